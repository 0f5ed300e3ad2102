' Stand-in for Microsoft SQL Server: the program. SqlServer.exe [-port N] [-data folder]
' (defaults: the appSettings Port and DataFolder of SqlServer.exe.config, else 1433 and SqlServerData
' beside the program). Listens on 127.0.0.1 until ended.
Imports System.Configuration

Namespace SqlServer

    Public Module Program

        Public Sub Main(args As String())
            Dim port = CInt(If(ConfigurationManager.AppSettings("Port"), "1433"))
            Dim data = If(ConfigurationManager.AppSettings("DataFolder"), "SqlServerData")
            For i = 0 To args.Length - 2
                If args(i).Equals("-port", StringComparison.OrdinalIgnoreCase) Then port = CInt(args(i + 1))
                If args(i).Equals("-data", StringComparison.OrdinalIgnoreCase) Then data = args(i + 1)
            Next
            data = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, data)
            Dim server As New TdsServer(port, data)
            server.Start()
            Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & server.Port & ", data in " & data)
            Threading.Thread.Sleep(Threading.Timeout.Infinite)
        End Sub

    End Module

End Namespace
