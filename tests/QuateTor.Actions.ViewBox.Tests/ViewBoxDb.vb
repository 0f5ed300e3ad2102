Imports System.IO
Imports ViewBox

''' <summary>
''' The ViewBox database of the tests on the SQL Server stand-in (started in-process on a free port):
''' the ViewBox tables made by the program's own check, a view made for the try (vParts over Parts,
''' rows A..D), its datasource, the class "Parts" with a link to itself and an action.
''' </summary>
Friend Class ViewBoxDb

    Private Shared ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "viewbox-tests-" & Guid.NewGuid().ToString("N"))
    Private Shared _server As SqlServer.TdsServer
    Public Shared Parts As [Class]

    ''' <summary>Sets everything up once for the whole run.</summary>
    Public Shared Sub Init()
        SyncLock Folder
            If _server IsNot Nothing Then Return
            _server = New SqlServer.TdsServer(0, Folder)
            _server.Start()
            ViewBoxSettings.Server = "127.0.0.1," & _server.Port
            ViewBoxSettings.Database = "ViewBox"
            ViewBoxSettings.User = "sa"
            ViewBoxSettings.Password = "x"
            ViewBoxSettings.WindowsAuthentication = False
            ViewBoxSettings.PathToQuateTor = AppDomain.CurrentDomain.BaseDirectory
            If Not ViewBoxSettings.Datasource.DbCheckOrCreate(DataSourceViewBox.DbCheck.CheckAndCreateWithMessage) Then Throw New Exception("no database")
            Sql("CREATE TABLE Parts (DPSGUID nvarchar(50) NOT NULL PRIMARY KEY, Name nvarchar(100) NULL, Material nvarchar(50) NULL, Weight int NULL)")
            Sql("CREATE VIEW vParts AS SELECT * FROM Parts")
            For Each r In {"'A','Bolt','Steel',10", "'B','Nut','Steel',2", "'C','Plate','Alu',50", "'D','Washer',NULL,1"}
                Sql("INSERT INTO Parts (DPSGUID, Name, Material, Weight) VALUES (" & r & ")")
            Next

            Dim ds = CType(DatasourceList.NewDatasource(), DatabaseSql)
            ds.Name = "Local"
            ds.Server = ViewBoxSettings.Server : ds.Database = "ViewBox" : ds.User = "sa" : ds.Password = "x"
            DatasourceList.SaveToDb(ds)

            Parts = ClassList.NewClass()
            Parts.Name = "Parts"
            Parts.Datasource.DatasourceName = "Local"
            Parts.Datasource.ViewRead = "vParts"
            Parts.Datasource.ViewWrite = "Parts"
            Parts.Datasource.Preview = ""
            Parts.ColumnsClassArea.List.Single(Function(c) c.Name = "Name").Editable = Column.EditableEnum.Yes
            Parts.ConnectedClasses.Add(New ConnectedClass(Parts.Guid, Parts.Name, Parts.Guid, "Structure"))
            ClassList.SaveToDb(Parts)
            ViewBoxSettings.SetModified()
            If Not ViewBoxSettings.Initialize() Then Throw New Exception("not initialized")
            Parts = ClassList.GetClassByName("Parts")
        End SyncLock
    End Sub

    Public Shared Function Sql(command As String) As Integer
        Return ViewBoxSettings.Datasource.Execute(command, False)
    End Function

    Public Shared Function Rows(command As String) As DataTable
        Return ViewBoxSettings.Datasource.Read(command, False)
    End Function

End Class
