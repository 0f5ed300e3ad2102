' Stand-in for the PDF toolkit program pdftk.exe (burst, stamp, cat): hands its arguments on to
' Debian's pdftk (package pdftk-java, /usr/bin/pdftk), which does the work, and returns its exit code.
Module Program

    Function Main(args As String()) As Integer
        Dim psi As New ProcessStartInfo("/usr/bin/pdftk") With {.UseShellExecute = False}
        psi.Arguments = String.Join(" ", args.Select(Function(a) """" & a.Replace("\", "\\").Replace("""", "\""") & """"))
        Using p = Process.Start(psi)
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

End Module
