' Writes the mass properties and model-health figures of the active SolidWorks part or assembly
' into a SQL Server table, one row per configuration, as a configurable IAction. Run takes the
' application object from a run variable and ends quietly for drawings. It then opens a
' connection, checks the target table and reads its empty schema. For each chosen configuration it
' may switch to it and rebuild it, then fills a new row from the mass property object, the
' what's-wrong list, run info, file size and build numbers, and writes that row. After opening the
' connection, Run closes it before each exception it raises itself. When all configurations are
' walked, it restores the one that was active at the start.
Imports QuateTor.Interfaces
Imports SW = SolidWorks.Interop.sldworks
Imports SWconst = SolidWorks.Interop.swconst
Imports System.Data.SqlClient
Imports System.ComponentModel

<Interfaces.ActionAttribute("{9E0A5259-5A9F-4E0D-A36E-EF06B77F6082}", Name:="Snapshot", Title:="Snapshot", Description:="Für das aktive Dokument (nur Teile und Baugruppen erlaubt) werden Masseneigenschaften berechnet und als Snapshot in die Daten geschrieben", Category:="Global_Category_SolidWorksAnalyse", UseTimeout:=True, Position:=2)>
Public Class Snapshot
    Implements IAction

#Region "Properties/Eigenschaften"

    ''' <summary>
    ''' Holds the name of a run variable, not the application itself; Run looks the name up with
    ''' context.Variable.Get and expects a SldWorks object there.
    ''' </summary>
    <Interfaces.CategoryOrder("Eingabe", 1)>
    <PropertyOrder(1), DefaultValue("SOLIDWORKS")>
    <Description("Geben sie hier an, in welcher Variable sich die SolidWorks Instanz befindet")>
    <DisplayName("SOLIDWORKS"), Required, Variable(True)>
    Public Property SolidWorks As String = "SOLIDWORKS"

    ''' <summary>
    ''' Server, Datenbank, Benutzer, Kennwort and Tabelle are all passed through
    ''' context.Variable.Resolve before use.
    ''' </summary>
    <Interfaces.CategoryOrder("Datenbank", 2)>
    <PropertyOrder(1), DefaultValue("(localdb)\MSSQLLocalDB")>
    <Description("Name des Servers auf dem die Datenbank läuft")>
    <DisplayName("Server"), Required, Variable(False)>
    Public Property Server As String = "(localdb)\MSSQLLocalDB"

    <Interfaces.CategoryOrder("Datenbank", 2)>
    <PropertyOrder(2), DefaultValue("SOLROTIATools")>
    <Description("Name der Datenbank")>
    <DisplayName("Datenbank"), Required, Variable(False)>
    Public Property Datenbank As String = "SOLROTIATools"

    ''' <summary>
    ''' Passed to ConnectionAufbauen as it is, without resolving; when it is True, Benutzer and
    ''' Kennwort are still resolved and handed over.
    ''' </summary>
    <Interfaces.CategoryOrder("Datenbank", 2)>
    <PropertyOrder(3), DefaultValue(True)>
    <Description("Benutze anstelle Benutzer und Kennwort den angemeldeten Benutzer als Authentifizierung am SQL Server")>
    <DisplayName("Windows Authentifizierung")>
    Public Property WindowsAuthentifizierung As Boolean = True

    <Interfaces.CategoryOrder("Datenbank", 2)>
    <PropertyOrder(4)>
    <Description("Benutzername für die Datenbankanmeldung")>
    <DisplayName("Benutzer"), Variable(False)>
    Public Property Benutzer As String = ""

    <Interfaces.CategoryOrder("Datenbank", 2)>
    <PropertyOrder(5)>
    <PasswordPropertyText(True)>
    <Description("Kennwort des Benutzers für die Datenbankanmeldung")>
    <DisplayName("Kennwort"), Variable(False)>
    Public Property Kennwort As String = ""

    <Interfaces.CategoryOrder("Datenbank", 2)>
    <PropertyOrder(6), DefaultValue("Snapshot")>
    <Description("Tabelle in der die Masseneigenschaften gespeichert werden sollen")>
    <DisplayName("Tabelle"), Required, Variable(False)>
    Public Property Tabelle As String = "Snapshot"

    ''' <summary>
    ''' Run reads this through the backing field _AllConfigurations; it only takes effect when the
    ''' document has at least two configurations.
    ''' </summary>
    <Interfaces.CategoryOrder("Optionen", 3)>
    <PropertyOrder(1), DefaultValue(True)>
    <Description("Alle Konfigurationen durchgehen und davon einen Snapshot machen.")>
    <DisplayName("Alle Konfigurationen")>
    Public Property AllConfigurations As Boolean = True

    ''' <summary>
    ''' When True, every configuration is rebuilt with ForceRebuild3 before its mass properties are
    ''' taken.
    ''' </summary>
    <Interfaces.CategoryOrder("Optionen", 3)>
    <PropertyOrder(2), DefaultValue(True)>
    <Description("Soll die einzelne Konfiguration vorher neu aufgebaut werden.")>
    <DisplayName("neu Aufbauen")>
    Public Property Rebuild As Boolean = True

#End Region

    ''' <summary>
    ''' Führt die eigentliche Action aus. Die Variablen "context" ist vom Typ <see cref="Interfaces.IRunContext"/> und erlaubt Zugriff auf
    ''' Elemente der Ausführung. "options" ist vom Type <see cref="Interfaces.IRunOptions"/> und enthält relevante Angaben über die momentane
    ''' Ausführung.
    ''' </summary>
    ''' <param name="context">Enthält Informationen über die aktuelle Ausführung.</param>
    ''' <param name="options">Enthält Einstellungen, wie die Action ausgeführt werden soll.</param>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run

        Dim swApp As SW.SldWorks
        Dim swDoc As SW.ModelDoc2
        Dim swMP As SW.MassProperty
        Dim activeConfName As String = ""

        ' Helper used below to open the connection, check the table, read the schema and write the
        ' rows.
        Dim db As New Datenbank

        ' Rejects an empty variable name before any lookup, so the later error messages always
        ' name a real variable.
        If (SolidWorks Is Nothing OrElse SolidWorks.Length = 0) Then
            Throw New ApplicationException("kein Variable angegeben, in der sich das offene SolidWorks befindet.")
        End If

        ' Any failure of the lookup becomes an ApplicationException naming the variable; a lookup
        ' that succeeds but yields Nothing is caught by the next check.
        Try
            swApp = context.Variable.Get(SolidWorks)
        Catch ex As Exception
            Throw New ApplicationException($"kein SolidWorks in Variable '{SolidWorks}' vorhanden")
        End Try

        If (swApp Is Nothing) Then
            Throw New ApplicationException($"kein offenes SolidWorks in Variable '{SolidWorks}'")
        End If

        swDoc = swApp.ActiveDoc

        If (swDoc Is Nothing) Then
            Throw New ApplicationException("kein Dokument geladen.")
        End If

        ' Drawings end the run without an error and before any database access, so they produce no
        ' row.
        If TypeOf swDoc Is SW.DrawingDoc Then
            Exit Sub
        End If

        Dim tabellenName As String = context.Variable.Resolve(Tabelle)
        Dim srv As String
        Dim ds As String
        Dim usr As String
        Dim pwd As String
        Dim cn As SqlConnection

        context.Log(IRunContext.LogLevel.Info, "Snapshot: DB Check")
        srv = context.Variable.Resolve(Server)
        ds = context.Variable.Resolve(Datenbank)
        usr = context.Variable.Resolve(Benutzer)
        pwd = context.Variable.Resolve(Kennwort)

        ' A Nothing result means no usable connection; from here on each explicit exit closes cn
        ' first.
        cn = db.ConnectionAufbauen(srv, ds, usr, pwd, WindowsAuthentifizierung)

        If (cn Is Nothing) Then
            Throw New ApplicationException($"Konnte Verbindung zur Datenbank nicht aufbauen.")
        End If

        If (db.TabellePrüfen(cn, tabellenName) = False) Then
            cn.Close()
            Throw New ApplicationException($"Fehler beim Prüfen der Tabelle '{tabellenName}'.")
        End If

        ' The condition 1=0 returns no rows, so dsMP holds only the table's column structure; each
        ' row added later must match those column names.
        Dim sqlstr As String = $"SELECT * FROM {TabellenNameQuoten(tabellenName)} WHERE 1=0"
        Dim dsMP As DataTable = db.DatenLesen(cn, sqlstr)

        If (dsMP Is Nothing) Then
            cn.Close()
            Throw New ApplicationException($"Konnte Tabelle '{tabellenName}' nicht lesen")
        End If
        context.Log(IRunContext.LogLevel.Info, "Snapshot: DB OK")

        Dim configNames() As String
        ' Falls back to a single entry when the option is off or fewer than two configurations
        ' exist; with zero configurations the entry is the empty string and the row's
        ' Konfiguration is empty.
        If (_AllConfigurations = False) Or (swDoc.GetConfigurationCount < 2) Then
            ReDim configNames(0)
            configNames(0) = ""

            If (swDoc.GetConfigurationCount > 0) Then
                configNames(0) = swDoc.ConfigurationManager.ActiveConfiguration.Name
            End If

        Else
            ' Remembered only on this branch, so the restore after the loop runs only when
            ' configurations were walked.
            activeConfName = swDoc.ConfigurationManager.ActiveConfiguration.Name
            configNames = swDoc.GetConfigurationNames()
            ' If the name list comes back as Nothing, only the active configuration is measured.
            If (configNames Is Nothing) Then
                ReDim configNames(0)
                configNames(0) = swDoc.ConfigurationManager.ActiveConfiguration.Name
            End If

        End If

        For Each conf In configNames

            ' Switches only in the all-configurations case; otherwise the entry already names the
            ' active configuration, or is empty, and is measured as shown.
            If _AllConfigurations And conf.Length > 0 Then
                context.Log(IRunContext.LogLevel.Info, $"Snapshot: Conf -> {conf}")
                swDoc.ShowConfiguration2(conf)

            End If
            ' Together with the pause after the rebuild, this adds a fixed 500 ms twice, so each
            ' configuration costs at least one second.
            Threading.Thread.Sleep(500)

            If Rebuild Then
                context.Log(IRunContext.LogLevel.Info, "Snapshot: Rebuild")
                swDoc.ForceRebuild3(True)
            End If


            Threading.Thread.Sleep(500)


            context.Log(IRunContext.LogLevel.Info, "Snapshot: CreateMassProperty")
            swMP = swDoc.Extension.CreateMassProperty

            If (swMP Is Nothing) Then
                cn.Close()
                Throw New ApplicationException("Masseeigenschaften können nicht ermittelt werden.")
            Else
                ' The mass property values are returned in system units instead of the document's
                ' own units.
                swMP.UseSystemUnits = True
            End If


            context.Log(IRunContext.LogLevel.Info, "Snapshot: in Table")
            Try

                ' Adds a row to dsMP before filling it; every column written below must exist in
                ' the table, or the assignment throws into the Catch.
                Dim zeile As DataRow = dsMP.Rows.Add()
                zeile("GUID") = Guid.NewGuid.ToString
                zeile("Datum") = Now
                zeile("JobName") = System.IO.Path.GetFileName(context.RunInfo(IRunContext.RunInfoType.RunFileName))
                zeile("JobDatei") = context.RunInfo(IRunContext.RunInfoType.RunFileName)
                ' A JOB_ID run variable takes priority; only when it is missing or empty is the
                ' run GUID used.
                Dim id As String = context.Variable.Get("JOB_ID")
                If String.IsNullOrEmpty(id) Then id = context.RunInfo(IRunContext.RunInfoType.RunGuid)
                zeile("JobLaufGUID") = id

                zeile("JobLaufStart") = context.RunInfo(IRunContext.RunInfoType.RunStart)
                zeile("Dokument") = System.IO.Path.GetFileName(swDoc.GetPathName())
                zeile("DokumentPfad") = System.IO.Path.GetDirectoryName(swDoc.GetPathName())
                zeile("Konfiguration") = conf

                context.Log(IRunContext.LogLevel.Info, "Snapshot: Masseeigenschaften/Density")
                ' Assemblies always store NULL density; for parts a NaN or infinite density also
                ' becomes NULL, so that only finite numbers reach the column.
                If TypeOf (swDoc) Is SW.AssemblyDoc Then
                    zeile("Dichte") = DBNull.Value
                Else
                    If (Double.IsNaN(swMP.Density) Or Double.IsInfinity(swMP.Density)) Then
                        zeile("Dichte") = DBNull.Value
                    Else
                        zeile("Dichte") = swMP.Density
                    End If
                End If

                context.Log(IRunContext.LogLevel.Info, "Snapshot: Masseeigenschaften/Mass")
                zeile("Masse") = swMP.Mass

                context.Log(IRunContext.LogLevel.Info, "Snapshot: Masseeigenschaften/Volume")
                zeile("Volumen") = swMP.Volume

                context.Log(IRunContext.LogLevel.Info, "Snapshot: Masseeigenschaften/SurfaceArea")
                zeile("Oberflaeche") = swMP.SurfaceArea

                context.Log(IRunContext.LogLevel.Info, "Snapshot: Masseeigenschaften/CenterOfMass")
                zeile("Massenmittelpunkt_X") = swMP.CenterOfMass(0)
                zeile("Massenmittelpunkt_Y") = swMP.CenterOfMass(1)
                zeile("Massenmittelpunkt_Z") = swMP.CenterOfMass(2)

                context.Log(IRunContext.LogLevel.Info, "Snapshot: Masseeigenschaften/GetMomentOfInertia")

                ' Each call fetches the nine-element array again and takes one entry; the column
                ' names read the elements row by row as a 3x3 matrix, Lxx to Lzz.
                zeile("Traegheitsmomente_Lxx") = swMP.GetMomentOfInertia(0)(0)
                zeile("Traegheitsmomente_Lxy") = swMP.GetMomentOfInertia(0)(1)
                zeile("Traegheitsmomente_Lxz") = swMP.GetMomentOfInertia(0)(2)
                zeile("Traegheitsmomente_Lyx") = swMP.GetMomentOfInertia(0)(3)
                zeile("Traegheitsmomente_Lyy") = swMP.GetMomentOfInertia(0)(4)
                zeile("Traegheitsmomente_Lyz") = swMP.GetMomentOfInertia(0)(5)
                zeile("Traegheitsmomente_Lzx") = swMP.GetMomentOfInertia(0)(6)
                zeile("Traegheitsmomente_Lzy") = swMP.GetMomentOfInertia(0)(7)
                zeile("Traegheitsmomente_Lzz") = swMP.GetMomentOfInertia(0)(8)

                swMP = Nothing
                ' Always written as 0 here.
                zeile("Zeichnungsfehler") = 0
                context.Log(IRunContext.LogLevel.Info, "Snapshot: GetWhatsWrongCount")
                zeile("WhatsWrong") = swDoc.Extension.GetWhatsWrongCount

                ' GetWhatsWrong fills three parallel arrays by reference, indexed alike: feature,
                ' error code and warning flag. Any failure here is swallowed, which leaves
                ' WhatsWrongText unset while WhatsWrong still holds the count.
                If swDoc.Extension.GetWhatsWrongCount > 0 Then
                    Try
                        ' alle Fehler einsammeln
                        Dim errs As New List(Of (Feature As SW.Feature, ErrCode As SWconst.swFeatureError_e, IsWarning As Boolean))
                        Dim swFeats, errc, isWarn As Object
                        swFeats = Nothing
                        errc = Nothing
                        isWarn = Nothing
                        swDoc.Extension.GetWhatsWrong(swFeats, errc, isWarn)
                        For i As Integer = 0 To UBound(swFeats)
                            ' Each entry becomes "type name -> error code (WARNING)" or "(ERROR)";
                            ' Feature?. yields an empty type name for a missing feature, and the
                            ' entries are joined with line breaks.
                            errs.Add((swFeats(i), errc(i), isWarn(i)))
                        Next

                        ' Fehler formatieren und Warnungen möglichst nach unten
                        Dim errTxt = Join(errs.OrderByDescending(Function(e1) e1.IsWarning).ToList().
                                            Select(Function(e2) $"{e2.Feature?.GetTypeName2()} -> {e2.ErrCode} {If(e2.IsWarning, "(WARNING)", "(ERROR)")}").
                                            ToArray(), vbNewLine)
                        zeile("WhatsWrongText") = errTxt
                    Catch
                    End Try
                End If

                If Not (swDoc.FeatureManager.FeatureStatistics Is Nothing) Then
                    ' Written only when FeatureStatistics is available; otherwise the column keeps
                    ' its default.
                    zeile("TotalRebuildTime") = swDoc.FeatureManager.FeatureStatistics.TotalRebuildTime

                End If

                If Not (context.RunInfo("LoadTimeSpan") Is Nothing) Then
                    ' The run's load time in seconds; for example 2500 ms gives 2.5.
                    zeile("Ladezeit") = DirectCast(context.RunInfo("LoadTimeSpan"), TimeSpan).TotalMilliseconds / 1000
                End If

                ' A document that has never been saved has an empty path, so no file size is
                ' written; otherwise the size is in bytes.
                If (String.IsNullOrEmpty(swDoc.GetPathName()) = False) Then
                    If (System.IO.File.Exists(swDoc.GetPathName())) Then
                        zeile("Dateigroesse") = (New IO.FileInfo(swDoc.GetPathName())).Length
                    End If
                End If

                Dim buildno As String = ""
                Dim buildsw As String = ""
                Dim buildhf As String = ""
                Dim version() As String = Nothing

                context.Log(IRunContext.LogLevel.Info, "Snapshot: Build")
                ' Failures here are swallowed. If Split fails, version stays Nothing and both
                ' version columns are skipped. If GetBuildNumbers2 fails, the two build columns
                ' are written as empty strings.
                Try
                    version = Split(swApp.RevisionNumber(), ".")
                    swApp.GetBuildNumbers2(buildno, buildsw, buildhf)
                Catch ex As Exception
                End Try

                If (version IsNot Nothing) Then
                    ' RevisionNumber has the form major.sp.minor, and major plus 1992 gives the
                    ' release year, e.g. "30.1.0" yields 2022. SW_SP joins the next two parts with
                    ' a point and parses them with the invariant culture, independent of the
                    ' current culture.
                    zeile("SW_Version") = CInt(version(0)) + 1992
                    zeile("SW_SP") = Double.Parse($"{version(1)}.{version(2)}", System.Globalization.CultureInfo.InvariantCulture)
                End If
                zeile("SW_CurrentVersion") = buildsw
                zeile("SW_HotFixes") = buildhf
                zeile = Nothing

                ' Daten schreiben
                context.Log(IRunContext.LogLevel.Info, "Snapshot: Write DB")
                ' A failed write closes the connection and throws; the Catch below then logs that
                ' exception, closes again and rethrows.
                If db.DatenSchreiben(cn, dsMP) = False Then
                    cn.Close()
                    Throw New ApplicationException($"Fehler beim Schreiben in Tabelle '{tabellenName}'.")
                End If

            Catch ex As Exception
                ' Every failure while the row is built or written is logged with its exception
                ' here, and then passed on after the connection is closed.
                context.Log(IRunContext.LogLevel.Error, String.Empty, ex)
                cn.Close()
                Throw ex
            End Try

            'Den gesamten Ablauf abbrechen, wenn der Anwender das umbedingt will.
            If context.Runner.CancellationPending Then Exit For

        Next

        ' Reached when every configuration is done or cancellation is requested. Cancellation is
        ' checked only after a row is written, so rows already written stay.
        context.Log(IRunContext.LogLevel.Info, "Snapshot: DB Close")
        cn.Close()

        If (activeConfName <> String.Empty) Then
            ' Shows the configuration that was active at the start again, followed by the same 500
            ' ms pause.
            swDoc.ShowConfiguration2(activeConfName)
            Threading.Thread.Sleep(500)
        End If

        context.Log(IRunContext.LogLevel.Info, "Snapshot: Garbage Collection")

        ' Forces a full collection at the end of each run, after the mass property reference has
        ' been set to Nothing.
        GC.Collect()

    End Sub

    ''' <summary>
    ''' Setzt jeden Teil eines (ggf. mit Schema angegebenen) Tabellennamens in eckige Klammern.
    ''' </summary>
    Private Shared Function TabellenNameQuoten(name As String) As String
        ' Each part between points is quoted on its own, so a schema-qualified name such as
        ' "dbo.Snapshot" becomes "[dbo].[Snapshot]".
        Dim teile() As String = Split(name, ".")
        For i As Integer = 0 To UBound(teile)
            Dim teil As String = teile(i).Trim()
            ' A part already in brackets is unwrapped first and its doubled "]]" turned back into
            ' "]", so quoting is not applied twice: "[a]]b]" gives "a]b" and then "[a]]b]" again.
            If teil.Length >= 2 AndAlso teil.StartsWith("[") AndAlso teil.EndsWith("]") Then teil = teil.Substring(1, teil.Length - 2).Replace("]]", "]")
            ' Doubling each "]" keeps the name inside one bracketed identifier; an empty part
            ' becomes "[]".
            teile(i) = "[" & teil.Replace("]", "]]") & "]"
        Next
        Return Join(teile, ".")
    End Function

End Class
