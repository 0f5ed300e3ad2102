' Stand-in for SevenZip.SevenZipBase: the real one loads the native 7-Zip library from this path;
' the stand-in packs with SharpZipLib and only keeps the path.
Namespace SevenZip

    Public MustInherit Class SevenZipBase

        Friend Shared LibraryPath As String

        Public Shared Sub SetLibraryPath(libraryPath As String)
            SevenZipBase.LibraryPath = libraryPath
        End Sub

    End Class

End Namespace
