' Plain stand-in for the SWOOD material import helper (DPS.Swood.MaterialImporter.exe) that the material actions
' start as: "<xml file>" 0 loads the SWOODMat file into the SWOOD material library, "<xml file>" 1 writes the
' library into the file. The library is one SWOODMat XML file: %SWOOD_MATERIAL_LIBRARY%, else
' <CommonApplicationData>/SWOOD/Materials.xml. Exit code 0 when done.
Imports System.IO

Module MaterialImporter

    Function Main(args As String()) As Integer
        If args.Length < 2 Then Return 2
        Dim library = Environment.GetEnvironmentVariable("SWOOD_MATERIAL_LIBRARY")
        If String.IsNullOrEmpty(library) Then library = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "SWOOD", "Materials.xml")
        Try
            Select Case args(1)
                Case "0"
                    If XDocument.Load(args(0)).Root.Name.LocalName <> "SWOODMat" Then Return 1
                    Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(library)))
                    File.Copy(args(0), library, True)
                Case "1"
                    If File.Exists(library) Then
                        File.Copy(library, args(0), True)
                    Else
                        Dim empty As New XDocument(New XElement(XName.Get("SWOODMat", "http://www.eficad.com//SWOODMat"), New XAttribute("Version", 1)))
                        empty.Save(args(0))
                    End If
                Case Else
                    Return 2
            End Select
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Return 1
        End Try
    End Function

End Module
