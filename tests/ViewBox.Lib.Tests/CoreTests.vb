Imports System.IO
Imports Xunit
Imports ViewBox

''' <summary>The core as the viewers and the admin use it, on the class "Parts" configured on the view vParts.</summary>
Public Class CoreTests

    Public Sub New()
        ViewBoxDb.Init()
    End Sub

    <Fact>
    Public Sub ClassRowsFilteredSortedAndLimited()
        Dim cls = ViewBoxDb.Parts
        Assert.Equal({"A", "B"}, cls.GetData("WHERE Material='Steel'").Rows.Cast(Of DataRow).Select(Function(r) r("DPSGUID")).OrderBy(Function(x) x))
        Dim weight = cls.ColumnsClassArea.List.Single(Function(c) c.Name = "Weight")
        weight.SortOrder = 1 : weight.SortType = Column.SortTypeEnum.Descending
        cls.Datasource.MaxRows = 2
        Try
            Dim dt = cls.GetData()
            Assert.Equal({"Plate", "Bolt"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("Name")))
            Assert.True(CInt(dt.ExtendedProperties("ABSOLUTECOUNT")) >= 4)
        Finally
            weight.SortOrder = 0 : cls.Datasource.MaxRows = 1000
        End Try
    End Sub

    ''' <summary>A link stored from B to A reads as a parent of A seen from A and as a child of B seen from B.</summary>
    <Fact>
    Public Sub LinksReadFromBothSides()
        Dim g = ViewBoxDb.Parts.Guid
        ViewBoxDb.Sql($"INSERT INTO ViewBox_Connected (GUID, GUID_1, DPSGUID_1, GUID_2, DPSGUID_2, Equal, Attribute1) VALUES ('l1','{g}','B','{g}','A',0,'x2')")
        Dim link = ViewBoxDb.Parts.ConnectedClasses.Single()
        Dim fromA = link.GetData("A").Rows.Cast(Of DataRow).Single()
        Assert.Equal("B", fromA("DPSGUID"))
        Assert.Equal(CInt(ConnectionEnum.Parent), fromA("SOLROTIAConnection"))
        Assert.Equal("l1", fromA("SOLROTIAConnectedGUID"))
        Assert.Equal(CInt(ConnectionEnum.Child), link.GetData("B").Rows.Cast(Of DataRow).Single()("SOLROTIAConnection"))
        Assert.Empty(link.GetData("C").Rows)
    End Sub

    ''' <summary>Back to the standard layout, an attribute column hidden by Order -1 stays hidden.</summary>
    <Fact>
    Public Sub StandardLayoutKeepsHiddenAttributeColumn()
        Dim link = ViewBoxDb.Parts.ConnectedClasses.Single()
        Dim cls = link.Class, cols = link.Columns
        Dim hidden As New Column With {.Name = "Note", .Attribute = 9, .Order = -1}
        cols.Standard = False
        cols.List.Add(hidden)
        Try
            cols.Standard = True
            Assert.Contains(hidden, cols.List)
            Assert.Equal(-1, hidden.Order)
        Finally
            cols.List.Remove(hidden)
        End Try
    End Sub

    ''' <summary>An action runs its job through QuateTor.Interop with the area's parameters; the flags of its
    ''' ViewBoxReturn step come back. Run from a program, as the viewers do (Execute passes the program's path).</summary>
    <Fact>
    Public Sub ActionJobReturnsFlags()
        Dim file = JobRun.Save(Path.GetTempPath(), JobRun.Act("ViewBoxReturn", "RefreshClassArea", True, "RefreshLinkArea", True))
        Dim flags = ViewerProgram.Start({ViewBoxSettings.Server, file, ViewBoxDb.Parts.Guid})
        Assert.Equal(ActionExecuteEnum.RefreshClassArea Or ActionExecuteEnum.RefreshLinkArea, CType(flags, ActionExecuteEnum))
        IO.File.Delete(file)
    End Sub

    ''' <summary>Without a full licence (the stand-in grants none) only the first two classes by name load.</summary>
    <Fact>
    Public Sub LicenceLimitsClassesToTwo()
        Assert.Equal(ViewBoxSettings.LicenseModeEnum.Unregistered, ViewBoxSettings.LicenseMode)
        For Each name In {"Assemblies", "Drawings"}
            Dim cls = ClassList.NewClass()
            cls.Name = name
            ClassList.SaveToDb(cls)
        Next
        Assert.True(ViewBoxSettings.Initialize())
        Assert.Equal({"Assemblies", "Drawings"}, ClassList.List.Select(Function(c) c.Name))
        ViewBoxDb.Sql("DELETE FROM ViewBox_Classes WHERE Name<>'Parts'")
        Assert.True(ViewBoxSettings.Initialize())
        ViewBoxDb.Parts = ClassList.GetClassByName("Parts")
    End Sub

    ''' <summary>A datasource's password with an umlaut is the same password after a reload.</summary>
    <Fact>
    Public Sub DatasourcePasswordWithUmlautKept()
        Dim ds = CType(DatasourceList.NewDatasource(), DatabaseSql)
        ds.Name = "Umlaut" : ds.Password = "Schlüssel"
        DatasourceList.SaveToDb(ds)
        Try
            Assert.True(ViewBoxSettings.Initialize())
            Assert.Equal("Schlüssel", CType(DatasourceList.List.Single(Function(d) d.Name = "Umlaut"), DatabaseSql).Password)
        Finally
            DatasourceList.DeleteFromDb(ds)
            ViewBoxDb.Parts = ClassList.GetClassByName("Parts")
        End Try
    End Sub

    ''' <summary>An icon deleted through a copy of it leaves the icon list too.</summary>
    <Fact>
    Public Sub IconDeletedThroughCopyLeavesList()
        Dim ico = IconList.NewIcon() : ico.Name = "Kopie" : ico.Icon = New Drawing.Bitmap(16, 16)
        IconList.SaveToDb(ico)
        IconList.DeleteFromDb(CType(ico.Clone(), Icon))
        Assert.DoesNotContain(ico, IconList.List)
    End Sub

    ''' <summary>A structure's key column set on its copy leaves the structure itself as it was.</summary>
    <Fact>
    Public Sub StructureCopyEditedAlone()
        Dim stc As New StructuredClass(Guid.NewGuid().ToString(), "Baugruppe", ViewBoxDb.Parts.Guid)
        Dim main = stc.MainClass, copy = stc.Copy("Kopie")
        copy.MainClass.KeyColumn = "Name"
        Assert.Equal("", main.KeyColumn)
    End Sub

End Class

''' <summary>A program that runs an action as a viewer does: Run is the Main of a small exe made and started here.</summary>
Public Class ViewerProgram

    ''' <summary>Runs the action of job file args(1) for class args(2) on server args(0); returns its flags.</summary>
    Public Shared Function Run(args As String()) As Integer
        ViewBoxSettings.Server = args(0) : ViewBoxSettings.Database = "ViewBox" : ViewBoxSettings.User = "sa" : ViewBoxSettings.Password = "x"
        ViewBoxSettings.PathToQuateTor = AppDomain.CurrentDomain.BaseDirectory
        ViewBoxSettings.Initialize()
        Dim act = ActionList.NewAction()
        act.Job = args(1)
        Dim info As New ActionInformation With {.ClassAreaGuid = args(2)}
        info.ClassAreaDpsGuids.Add("A")
        Return act.Execute(info)
    End Function

    Public Shared Function Start(args As String()) As Integer
        Dim dir = AppDomain.CurrentDomain.BaseDirectory, exe = "ViewerHost" & Guid.NewGuid().ToString("N") & ".exe"
        Dim ab = AppDomain.CurrentDomain.DefineDynamicAssembly(New Reflection.AssemblyName(Path.GetFileNameWithoutExtension(exe)), Reflection.Emit.AssemblyBuilderAccess.Save, dir)
        Dim tb = ab.DefineDynamicModule(exe, exe).DefineType("Host", Reflection.TypeAttributes.Public)
        Dim main = tb.DefineMethod("Main", Reflection.MethodAttributes.Public Or Reflection.MethodAttributes.Static, GetType(Integer), {GetType(String())})
        Dim il = main.GetILGenerator()
        il.Emit(Reflection.Emit.OpCodes.Ldarg_0)
        il.Emit(Reflection.Emit.OpCodes.Call, GetType(ViewerProgram).GetMethod("Run"))
        il.Emit(Reflection.Emit.OpCodes.Ret)
        tb.CreateType()
        ab.SetEntryPoint(main)
        ab.Save(exe)
        Try
            Using p = Process.Start(New ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName, $"""{Path.Combine(dir, exe)}"" {String.Join(" ", args)}") With {.UseShellExecute = False})
                p.WaitForExit()
                Return p.ExitCode
            End Using
        Finally
            IO.File.Delete(Path.Combine(dir, exe))
        End Try
    End Function

End Class
