' Stand-in for SevenZip.SevenZipCompressor: packs files into a Zip archive (optionally with a
' password) or one file into a GZip archive, through SharpZipLib. Other formats are not supported.
Imports System.IO
Imports ICSharpCode.SharpZipLib.GZip
Imports ICSharpCode.SharpZipLib.Zip

Namespace SevenZip

    Public Class SevenZipCompressor
        Inherits SevenZipBase

        Public Property ArchiveFormat As OutArchiveFormat = OutArchiveFormat.SevenZip
        Public Property CompressionLevel As CompressionLevel = CompressionLevel.Normal
        Public Property CompressionMethod As CompressionMethod = CompressionMethod.Default
        Public Property CompressionMode As CompressionMode = CompressionMode.Create
        Public Property FastCompression As Boolean

        ''' <summary>Packs each file (value) under its name in the archive (key).</summary>
        Public Sub CompressFileDictionary(fileDictionary As Dictionary(Of String, String), archiveName As String, Optional password As String = "")
            ' SharpZipLib levels 0-9 for None, Fast, Low, Normal, High, Ultra
            Dim level As Integer = {0, 1, 3, 5, 7, 9}(CompressionLevel)
            Select Case ArchiveFormat
                Case OutArchiveFormat.Zip
                    Using zip As New ZipOutputStream(File.Create(archiveName))
                        zip.SetLevel(level)
                        If Not String.IsNullOrEmpty(password) Then zip.Password = password
                        For Each item In fileDictionary
                            zip.PutNextEntry(New ZipEntry(ZipEntry.CleanName(item.Key)) With {.DateTime = File.GetLastWriteTime(item.Value)})
                            Using source = File.OpenRead(item.Value)
                                source.CopyTo(zip)
                            End Using
                            zip.CloseEntry()
                        Next
                    End Using
                Case OutArchiveFormat.GZip
                    If fileDictionary.Count <> 1 Then Throw New ArgumentException("A GZip archive holds exactly one file.")
                    If Not String.IsNullOrEmpty(password) Then Throw New NotSupportedException("A GZip archive has no password.")
                    Using gz As New GZipOutputStream(File.Create(archiveName)), source = File.OpenRead(fileDictionary.Values.First())
                        gz.SetLevel(Math.Max(level, 1))
                        source.CopyTo(gz)
                    End Using
                Case Else
                    Throw New NotSupportedException($"Archive format {ArchiveFormat} is not supported.")
            End Select
        End Sub

    End Class

End Namespace
