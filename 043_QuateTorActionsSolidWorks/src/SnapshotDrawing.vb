' Records one database row per drawing sheet for the active SolidWorks document. Each row holds
' job run data, the pixel difference from an earlier image compare, the what's-wrong count,
' rebuild and load times, file size and SolidWorks version. Run gets the SolidWorks instance from
' a context variable and connects through the Datenbank helper. It checks the table and reads an
' empty DataTable with the table's columns, then activates, optionally rebuilds, fills and writes
' a row for each sheet. Earlier actions feed it through the RunInfo keys "Zeichnungsfehler" and
' "LoadTimeSpan", and documents that are not drawings are skipped without error.
Imports System.ComponentModel
Imports QuateTor.Interfaces
Imports SolidWorks.Interop.sldworks
Imports System.Data.SqlClient

<ActionAttribute("{F837E2B0-D6BE-4234-9DE3-F99F64BBB6F0} ", Name:="Snapshot Zeichnung", Title:="Snapshot Zeichnung", Description:="Für das aktive Dokument (nur Zeichnungen erlaubt) wird ein Snapshot erstellt und wenn ein 'Bilder vergleichen' gelaufen ist die Pixelunterschiede mit abgelegt.", Category:="Global_Category_SolidWorksAnalyse", UseTimeout:=True, Position:=3)>
Public Class SnapshotDrawing
    Implements IAction

#Region "Properties"
    ''' <summary>
    ''' Holds the name of a context variable, not the instance itself; Run looks the instance up
    ''' under this name.
    ''' </summary>
    <CategoryOrder("Eingabe", 1), DisplayName("SOLIDWORKS"), Description("Geben sie hier an, in welcher Variable sich die SolidWorks Instanz befindet"), DefaultValue("SOLIDWORKS"), PropertyOrder(1), Variable(True), [Required]>
    Public Property SolidWorks As String = "SOLIDWORKS"


    <CategoryOrder("Datenbank", 2), DisplayName("Server"), Description("Name des Servers auf dem die Datenbank läuft"), DefaultValue("(localdb)\MSSQLLocalDB"), PropertyOrder(1), [Required], Variable(False)>
    Public Property Server As String = "(localdb)\MSSQLLocalDB"
    <CategoryOrder("Datenbank", 2), DisplayName("Datenbank"), Description("Name der Datenbank"), DefaultValue("SOLROTIATools"), PropertyOrder(2), [Required], Variable(False)>
    Public Property Datenbank As String = "SOLROTIATools"
    <CategoryOrder("Datenbank", 2), DisplayName("Windows Authentifizierung"), Description("Benutze anstelle Benutzer und Kennwort den angemeldeten Benutzer als Authentifizierung am SQL Server"), DefaultValue(True), PropertyOrder(3)>
    Public Property WindowsAuthentifizierung As Boolean = True
    <CategoryOrder("Datenbank", 2), DisplayName("Benutzer"), Description("Benutzername für die Datenbankanmeldung"), PropertyOrder(4), Variable(False)>
    Public Property Benutzer As String = ""
    <CategoryOrder("Datenbank", 2), DisplayName("Kennwort"), Description("Kennwort des Benutzers für die Datenbankanmeldung"), PropertyOrder(5), Variable(False), PasswordPropertyText(True)>
    Public Property Kennwort As String = ""
    ''' <summary>
    ''' May be schema-qualified with dots; Run bracket-quotes each dot-separated part before
    ''' building SQL.
    ''' </summary>
    <CategoryOrder("Datenbank", 2), DisplayName("Tabelle"), Description("Tabelle in der die Masseneigenschaften gespeichert werden sollen"), DefaultValue("Snapshot"), PropertyOrder(6), [Required], Variable(False)>
    Public Property Tabelle As String = "Snapshot"

    ''' <summary>
    ''' When false, or when the drawing has fewer than two sheets, only the first sheet name is
    ''' recorded and no sheet is activated.
    ''' </summary>
    <CategoryOrder("Optionen", 3), DisplayName("Alle Blätter"), Description("Alle Blätter durchgehen und davon ein Snapshot machen."), DefaultValue(True), PropertyOrder(1)>
    Public Property AllSheets As Boolean = True
    <CategoryOrder("Optionen", 3), DisplayName("neu Aufbauen"), Description("Soll das einzelne Blatt vorher neu aufgebaut werden."), DefaultValue(True), PropertyOrder(2)>
    Public Property Rebuild As Boolean = True

#End Region

#Region "Methods"
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim Sw As SldWorks
        Dim Doc As ModelDoc2
        Dim DocD As DrawingDoc
        Dim Sheet As Sheet = Nothing

        Dim DB As New Datenbank

        ' An empty variable name is rejected here, and a missing value in the next check, so that
        ' the cast below only fails on a value of the wrong type.
        If SolidWorks Is Nothing OrElse SolidWorks.Length = 0 Then Throw New ApplicationException("kein Variable angegeben, in der sich das offene SolidWorks befindet.")
        If context.Variable.Get(SolidWorks) Is Nothing Then Throw New ApplicationException($"kein offenes SolidWorks in Variable '{SolidWorks}'")
        Try
            Sw = context.Variable.Get(SolidWorks)
        Catch ex As Exception
            Throw New ApplicationException($"kein SolidWorks in Variable '{SolidWorks}' vorhanden")
        End Try

        Doc = Sw.ActiveDoc()
        If Doc Is Nothing Then Throw New ApplicationException($"kein Dokument geladen.")

        ' Parts and assemblies fall through this test, so Run ends without writing anything.
        If TypeOf Doc Is DrawingDoc Then

            DocD = CType(Doc, DrawingDoc)

            Dim _server As String = context.Variable.Resolve(Server)
            Dim _database As String = context.Variable.Resolve(Datenbank)
            Dim _user As String = context.Variable.Resolve(Benutzer)
            Dim _password As String = context.Variable.Resolve(Kennwort)
            Dim _table As String = context.Variable.Resolve(Tabelle)

            Dim Connection As SqlConnection = DB.ConnectionAufbauen(_server, _database, _user, _password, WindowsAuthentifizierung)
            If Connection Is Nothing Then Throw New ApplicationException("Konnte Verbindung zur Datenbank nicht aufbauen.")

            ' Every failure path after the connection opens closes it before throwing.
            If DB.TabellePrüfen(Connection, _table) = False Then
                Connection.Close()
                Throw New ApplicationException($"Fehler beim Prüfen der Tabelle '{_table}'.")
            End If

            ' Each part is stripped of outer brackets and has any inner "]" doubled, so
            ' "dbo.Snapshot" becomes "[dbo].[Snapshot]" and a name cannot escape its quoting.
            Dim _quotedTable As String = String.Join(".", If(_table, "").Split("."c).Select(Function(part) "[" & part.Trim("["c, "]"c).Replace("]", "]]") & "]"))
            ' WHERE 1=0 returns no rows, so _dt is an empty table carrying the target's columns,
            ' and the rows added below fill it.
            Dim _sql As String = $"SELECT * FROM {_quotedTable} WHERE 1=0"
            Dim _dt As DataTable = DB.DatenLesen(Connection, _sql)
            If _dt Is Nothing Then
                Connection.Close()
                Throw New ApplicationException($"Konnte Tabelle '{_table}' nicht lesen")
            End If

            Dim SheetNames As String()
            ' In single-sheet mode the first sheet in the drawing's list is used, not the current
            ' one; with zero sheets the name stays empty.
            If _AllSheets = False Or DocD.GetSheetCount < 2 Then
                ReDim SheetNames(0)
                SheetNames(0) = ""
                If DocD.GetSheetCount > 0 Then
                    SheetNames(0) = DocD.GetSheetNames()(0)
                End If
            Else
                ' The current sheet is remembered only in all-sheets mode, where sheets get
                ' switched; it is restored at the end and in the error handler.
                Sheet = DocD.GetCurrentSheet()
                SheetNames = DocD.GetSheetNames()
                If SheetNames Is Nothing Then
                    ReDim SheetNames(0)
                    SheetNames(0) = CType(DocD.GetCurrentSheet(), Sheet).GetName()
                End If
            End If

            For Each _name In SheetNames

                ' Activation and rebuild come before the row is filled, so the counts and times
                ' below reflect the sheet just made active.
                If _AllSheets And _name.Length > 0 Then DocD.ActivateSheet(_name)
                If Rebuild Then Doc.ForceRebuild3(True)

                ' Characters illegal in file names become "_", e.g. "Blatt:1" turns into
                ' "Blatt_1", so the name matches the image file names used as keys in the compare
                ' results.
                For Each InvalidChr In IO.Path.GetInvalidFileNameChars
                    _name = _name.Replace(InvalidChr.ToString, "_")
                Next

                Try
                    ' Rows.Add() both creates the row and appends it to _dt, so the assignments
                    ' below fill a row already in the table.
                    Dim row As DataRow = _dt.Rows.Add()
                    row("GUID") = Guid.NewGuid.ToString

                    row("Datum") = Now
                    row("JobName") = IO.Path.GetFileName(context.RunInfo(IRunContext.RunInfoType.JobPath))
                    row("JobDatei") = context.RunInfo(IRunContext.RunInfoType.JobPath)
                    row("JobLaufGUID") = context.RunInfo(IRunContext.RunInfoType.RunID)
                    row("JobLaufStart") = context.RunInfo(IRunContext.RunInfoType.RunStartTime)

                    row("Dokument") = IO.Path.GetFileName(Doc.GetPathName)
                    row("DokumentPfad") = IO.Path.GetDirectoryName(Doc.GetPathName)

                    row("Konfiguration") = _name

                    ' Defaults to 0; otherwise it takes the value of the first key ending in
                    ' "<sheet>.tif", compared case-insensitively, e.g. "…\Blatt_1.tif" for sheet
                    ' "Blatt_1".
                    row("Zeichnungsfehler") = 0
                    If context.RunInfo("Zeichnungsfehler") IsNot Nothing Then
                        Dim Merker = CType(context.RunInfo("Zeichnungsfehler"), Dictionary(Of String, Double))
                        For Each key In Merker.Keys
                            If key.EndsWith($"{_name}.tif", StringComparison.CurrentCultureIgnoreCase) Then
                                row("Zeichnungsfehler") = Merker(key)
                                Exit For
                            End If
                        Next
                    End If

                    ' What's-wrong count, rebuild time, load time and file size are document-wide,
                    ' so each sheet's row repeats them.
                    row("WhatsWrong") = Doc.Extension.GetWhatsWrongCount

                    If Not Doc.FeatureManager.FeatureStatistics Is Nothing Then row("TotalRebuildTime") = Doc.FeatureManager.FeatureStatistics.TotalRebuildTime

                    If context.RunInfo("LoadTimeSpan") IsNot Nothing Then
                        ' Converts to seconds, e.g. 1500 ms is stored as 1.5.
                        row("Ladezeit") = CType(context.RunInfo("LoadTimeSpan"), TimeSpan).TotalMilliseconds / 1000
                    End If

                    ' An unsaved document has no path, so the size column is left unset.
                    If Doc.GetPathName IsNot Nothing AndAlso Doc.GetPathName.Length > 0 AndAlso IO.File.Exists(Doc.GetPathName) Then
                        row("Dateigroesse") = New IO.FileInfo(Doc.GetPathName).Length
                    End If

                    Dim SwBaseVersion As String = ""
                    Dim SwCurrentVersion As String = ""
                    Dim SwHotFixes As String = ""
                    Dim parts As String() = Nothing
                    ' Errors while reading version data are ignored; the version columns then stay
                    ' unset or empty.
                    Try
                        parts = Split(Sw.RevisionNumber(), ".")
                        Sw.GetBuildNumbers2(SwBaseVersion, SwCurrentVersion, SwHotFixes)
                    Catch ex As Exception

                    End Try
                    If parts IsNot Nothing Then
                        ' For example, "30.1.0" gives SW_Version 2022. SW_SP is built as "1.0" and
                        ' converted with the invariant culture, which gives 1.0 on every system.
                        row("SW_Version") = CInt(parts(0)) + 1992
                        row("SW_SP") = Double.Parse($"{parts(1)}.{parts(2)}", Globalization.CultureInfo.InvariantCulture)
                    End If
                    row("SW_CurrentVersion") = SwCurrentVersion
                    row("SW_HotFixes") = SwHotFixes

                    ' Only the local reference is dropped; the row stays in _dt for the write
                    ' below.
                    row = Nothing

                    ' A failed write throws inside the Try, so the handler below also restores the
                    ' sheet and logs.
                    If DB.DatenSchreiben(Connection, _dt) = False Then
                        Connection.Close()
                        Throw New ApplicationException($"Fehler beim Schreiben in Tabelle '{_table}'.")
                    End If

                Catch ex As Exception
                    ' On any failure the original sheet is reactivated and the error logged before
                    ' it is rethrown to the caller.
                    Connection.Close()
                    If Sheet IsNot Nothing Then DocD.ActivateSheet(Sheet.GetName())
                    context.Log(IRunContext.LogLevel.Error, String.Empty, ex)
                    Throw ex
                End Try

            Next

            ' Cleared only after every sheet is written, so later snapshots in the same run do not
            ' pick up these compare results.
            context.RunInfo("Zeichnungsfehler") = Nothing

            Connection.Close()

            ' Puts the drawing back on the sheet that was active before Run, when sheets were
            ' switched.
            If Sheet IsNot Nothing Then DocD.ActivateSheet(Sheet.GetName())

        End If
    End Sub

#End Region

End Class
