' Imports a bill-of-materials XML file into a temporary SQL database and stores the resulting
' import id in a run variable. Run first builds ResolvedProperties, which resolves the file path,
' alias sets and datasource credentials and throws before any database work if one of them is
' missing. It then gets an ITempDb from the provider, fills one ITempDbImport and executes it
' once. Elements without a parent become metadata rows; every other element becomes a parent-child
' row linked to its parent's metadata row, so the XML reader must yield each parent before its
' children. MetaDataRow and ParentChildRow translate property names into DataRow column names
' through an alias set, and TempDbParameter carries the connection settings and alias sets to the
' provider.
Imports QuateTor.Interfaces
Imports System.ComponentModel
Imports System.Data
Imports System.Net
Imports System.Security

<Action("{0BC9E48D-F6CF-476D-BF93-E3DA8C491933}", Name:="SWOOD_XML_Import", Title:="SwoodXmlImportOld_Title", Description:="SwoodXmlImportOld_Description", Category:="Global_Category_SwoodImportOld", Position:=6, AllowSubAction:=False, UseTimeout:=True)>
<Obsolete("Use SwoodXmlImport instead")>
Public Class SWOOD_XML_Import
    Implements IAction

    Private ReadOnly _tempDbProvider As ITempDbProvider
    Private ReadOnly _swoodXml As ISwoodXml

    ''' <summary>
    ''' Default for MetaDataAlias: the property names are joined by vbNewLine, one per line, with no
    ''' trailing line break, so splitting on vbNewLine gives one name per entry and no empty last
    ''' item. With this default, the first line is Dateiname, which is the name an AliasSetNotFound
    ''' message would show.
    ''' </summary>
    Const CMetaDataAliasList As String = "Dateiname" + vbNewLine +
                                        "Konfigurationsname" + vbNewLine +
                                        "DateitypSWX" + vbNewLine +
                                        "DateiPfad" + vbNewLine +
                                        "Stuecklistentyp" + vbNewLine +
                                        "ReportGUID" + vbNewLine +
                                        "Fingerprint" + vbNewLine +
                                        "PJDateiname" + vbNewLine +
                                        "PJNummer" + vbNewLine +
                                        "PJProduktionsnummer" + vbNewLine +
                                        "PJKunde" + vbNewLine +
                                        "PJBauvorhaben" + vbNewLine +
                                        "PJBeschreibung" + vbNewLine +
                                        "PJBeschreibung2" + vbNewLine +
                                        "PJBemerkung" + vbNewLine +
                                        "PJOrt" + vbNewLine +
                                        "PJTermin" + vbNewLine +
                                        "PJLieferart" + vbNewLine +
                                        "PJProjektleiter" + vbNewLine +
                                        "PJArbeitsvorbereiter" + vbNewLine +
                                        "PJBMenge" + vbNewLine +
                                        "PJBMengeVon" + vbNewLine +
                                        "BGDateiname" + vbNewLine +
                                        "MoebelFinishInnenMaterial" + vbNewLine +
                                        "MoebelFinishAussenMaterial" + vbNewLine +
                                        "PDateiname" + vbNewLine +
                                        "PNummer" + vbNewLine +
                                        "PBeschreibung" + vbNewLine +
                                        "PBemerkung" + vbNewLine +
                                        "BMenge" + vbNewLine +
                                        "SWDSNr" + vbNewLine +
                                        "Beschreibung" + vbNewLine +
                                        "Beschreibung2" + vbNewLine +
                                        "Beschreibung3" + vbNewLine +
                                        "Beschreibung4" + vbNewLine +
                                        "Beschreibung5" + vbNewLine +
                                        "Beschreibung6" + vbNewLine +
                                        "Bemerkung" + vbNewLine +
                                        "Bemerkung2" + vbNewLine +
                                        "Artikelgruppe" + vbNewLine +
                                        "Artikelnummer" + vbNewLine +
                                        "Beschaffungsart" + vbNewLine +
                                        "Gewicht" + vbNewLine +
                                        "Kosten" + vbNewLine +
                                        "Lieferant" + vbNewLine +
                                        "L-Artikelnummer" + vbNewLine +
                                        "Hersteller" + vbNewLine +
                                        "H-Artikelnummer" + vbNewLine +
                                        "Laenge" + vbNewLine +
                                        "Dicke" + vbNewLine +
                                        "Breite" + vbNewLine +
                                        "Tiefe" + vbNewLine +
                                        "Hoehe" + vbNewLine +
                                        "BeschlagBrLa" + vbNewLine +
                                        "BeschlagTiBr" + vbNewLine +
                                        "BeschlagHoDi" + vbNewLine +
                                        "Blocknummer" + vbNewLine +
                                        "Kategorie" + vbNewLine +
                                        "ZuschlagTraeger" + vbNewLine +
                                        "ZuschlagBelag" + vbNewLine +
                                        "ZuschlagKante" + vbNewLine +
                                        "FinishMengeEinheit" + vbNewLine +
                                        "Artikel" + vbNewLine +
                                        "TraegerBeschreibung" + vbNewLine +
                                        "TraegerEinheit" + vbNewLine +
                                        "TraegerFZuschnitt" + vbNewLine +
                                        "TraegerMaserung" + vbNewLine +
                                        "TraegerFaserrichtung" + vbNewLine +
                                        "TraegerVerschnittzuschlag" + vbNewLine +
                                        "TraegerFlaecheOV" + vbNewLine +
                                        "TraegerFlaecheMV" + vbNewLine +
                                        "TraegerLieferant" + vbNewLine +
                                        "TraegerL-Artikelnummer" + vbNewLine +
                                        "TraegerFertigLaenge" + vbNewLine +
                                        "TraegerFertigBreite" + vbNewLine +
                                        "TraegerFertigDicke" + vbNewLine +
                                        "TraegerZuschnittLaenge" + vbNewLine +
                                        "TraegerZuschnittBreite" + vbNewLine +
                                        "TraegerZuschnittDicke" + vbNewLine +
                                        "TraegerRohLaenge" + vbNewLine +
                                        "TraegerRohBreite" + vbNewLine +
                                        "TraegerRohDicke" + vbNewLine +
                                        "TraegerAufmassLaenge" + vbNewLine +
                                        "TraegerAufmassBreite" + vbNewLine +
                                        "OberflaecheObenArtikel" + vbNewLine +
                                        "OberflaecheObenBeschreibung" + vbNewLine +
                                        "OberflaecheObenEinheit" + vbNewLine +
                                        "OberflaecheObenMenge" + vbNewLine +
                                        "OberflaecheObenLieferant" + vbNewLine +
                                        "OberflaecheObenL-Artikelnummer" + vbNewLine +
                                        "OberflaecheUntenArtikel" + vbNewLine +
                                        "OberflaecheUntenBeschreibung" + vbNewLine +
                                        "OberflaecheUntenEinheit" + vbNewLine +
                                        "OberflaecheUntenMenge" + vbNewLine +
                                        "OberflaecheUntenLieferant" + vbNewLine +
                                        "OberflaecheUntenL-Artikelnummer" + vbNewLine +
                                        "BelagObenArtikel" + vbNewLine +
                                        "BelagObenBeschreibung" + vbNewLine +
                                        "BelagObenEinheit" + vbNewLine +
                                        "BelagObenFaserrichtung" + vbNewLine +
                                        "BelagObenMaserung" + vbNewLine +
                                        "BelagObenFZuschnitt" + vbNewLine +
                                        "BelagObenVerschnittzuschlag" + vbNewLine +
                                        "BelagObenFlaecheOV" + vbNewLine +
                                        "BelagObenFlaecheMV" + vbNewLine +
                                        "BelagObenLieferant" + vbNewLine +
                                        "BelagObenL-Artikelnummer" + vbNewLine +
                                        "BelagObenZuschnittLaenge" + vbNewLine +
                                        "BelagObenZuschnittBreite" + vbNewLine +
                                        "BelagObenZuschnittDicke" + vbNewLine +
                                        "BelagUntenArtikel" + vbNewLine +
                                        "BelagUntenBeschreibung" + vbNewLine +
                                        "BelagUntenEinheit" + vbNewLine +
                                        "BelagUntenFaserrichtung" + vbNewLine +
                                        "BelagUntenMaserung" + vbNewLine +
                                        "BelagUntenFZuschnitt" + vbNewLine +
                                        "BelagUntenVerschnittzuschlag" + vbNewLine +
                                        "BelagUntenFlaecheOV" + vbNewLine +
                                        "BelagUntenFlaecheMV" + vbNewLine +
                                        "BelagUntenLieferant" + vbNewLine +
                                        "BelagUntenL-Artikelnummer" + vbNewLine +
                                        "BelagUntenZuschnittLaenge" + vbNewLine +
                                        "BelagUntenZuschnittBreite" + vbNewLine +
                                        "BelagUntenZuschnittDicke" + vbNewLine +
                                        "KantenEckeVL" + vbNewLine +
                                        "KantenEckeVR" + vbNewLine +
                                        "KantenEckeHL" + vbNewLine +
                                        "KantenEckeHR" + vbNewLine +
                                        "KantenReihenfolgeVorne" + vbNewLine +
                                        "KantenReihenfolgeHinten" + vbNewLine +
                                        "KantenReihenfolgeLinks" + vbNewLine +
                                        "KantenReihenfolgeRechts" + vbNewLine +
                                        "KanteVorneArtikel" + vbNewLine +
                                        "KanteVorneBeschreibung" + vbNewLine +
                                        "KanteVorneEinheit" + vbNewLine +
                                        "KanteVorneTyp" + vbNewLine +
                                        "KanteVorneVerschnittzuschlag" + vbNewLine +
                                        "KanteVorneLieferant" + vbNewLine +
                                        "KanteVorneL-Artikelnummer" + vbNewLine +
                                        "KanteVorneFertigLaenge" + vbNewLine +
                                        "KanteVorneFertigDicke" + vbNewLine +
                                        "KanteVorneZuschnittLaenge" + vbNewLine +
                                        "KanteVorneZuschnittBreite" + vbNewLine +
                                        "KanteVorneZuschnittDicke" + vbNewLine +
                                        "KanteHintenArtikel" + vbNewLine +
                                        "KanteHintenBeschreibung" + vbNewLine +
                                        "KanteHintenEinheit" + vbNewLine +
                                        "KanteHintenTyp" + vbNewLine +
                                        "KanteHintenVerschnittzuschlag" + vbNewLine +
                                        "KanteHintenLieferant" + vbNewLine +
                                        "KanteHintenL-Artikelnummer" + vbNewLine +
                                        "KanteHintenFertigLaenge" + vbNewLine +
                                        "KanteHintenFertigDicke" + vbNewLine +
                                        "KanteHintenZuschnittLaenge" + vbNewLine +
                                        "KanteHintenZuschnittBreite" + vbNewLine +
                                        "KanteHintenZuschnittDicke" + vbNewLine +
                                        "KanteLinksArtikel" + vbNewLine +
                                        "KanteLinksBeschreibung" + vbNewLine +
                                        "KanteLinksEinheit" + vbNewLine +
                                        "KanteLinksTyp" + vbNewLine +
                                        "KanteLinksVerschnittzuschlag" + vbNewLine +
                                        "KanteLinksLieferant" + vbNewLine +
                                        "KanteLinksL-Artikelnummer" + vbNewLine +
                                        "KanteLinksFertigLaenge" + vbNewLine +
                                        "KanteLinksFertigDicke" + vbNewLine +
                                        "KanteLinksZuschnittLaenge" + vbNewLine +
                                        "KanteLinksZuschnittBreite" + vbNewLine +
                                        "KanteLinksZuschnittDicke" + vbNewLine +
                                        "KanteRechtsArtikel" + vbNewLine +
                                        "KanteRechtsBeschreibung" + vbNewLine +
                                        "KanteRechtsEinheit" + vbNewLine +
                                        "KanteRechtsTyp" + vbNewLine +
                                        "KanteRechtsVerschnittzuschlag" + vbNewLine +
                                        "KanteRechtsLieferant" + vbNewLine +
                                        "KanteRechtsL-Artikelnummer" + vbNewLine +
                                        "KanteRechtsFertigLaenge" + vbNewLine +
                                        "KanteRechtsFertigDicke" + vbNewLine +
                                        "KanteRechtsZuschnittLaenge" + vbNewLine +
                                        "KanteRechtsZuschnittBreite" + vbNewLine +
                                        "KanteRechtsZuschnittDicke" + vbNewLine +
                                        "NCProgrammAnzahl"

    ''' <summary>
    ''' Default construction wires in the private TempDbProvider, so every Run gets a new TempDb,
    ''' and one SwoodXml reader that is kept for the life of this action instance.
    ''' </summary>
    Public Sub New()
        _tempDbProvider = New TempDbProvider()
        _swoodXml = New SwoodXml()
    End Sub

    ''' <summary>
    ''' Both collaborators are required, so passing Nothing for either one fails here with
    ''' ArgumentNullException instead of failing later in Run.
    ''' </summary>
    Public Sub New(tempDbProvider As ITempDbProvider, swoodXml As ISwoodXml)
        If tempDbProvider Is Nothing Then
            Throw New ArgumentNullException(NameOf(tempDbProvider))
        End If
        If swoodXml Is Nothing Then
            Throw New ArgumentNullException(NameOf(swoodXml))
        End If

        _tempDbProvider = tempDbProvider
        _swoodXml = swoodXml
    End Sub

    ''' <summary>
    ''' Holds every setting Run needs, resolved and checked in the constructor in a fixed order:
    ''' file, metadata alias, parent-child alias, DpsTaskId, then datasource. The first failure
    ''' throws ApplicationException, so no database work starts with incomplete settings.
    ''' </summary>
    Private Class ResolvedProperties

        Public Sub New(context As IRunContext, action As SWOOD_XML_Import)
            ' Variables in XmlFile are resolved before PathCompletion, and the emptiness check
            ' below applies to the completed path, so a value that resolves to nothing is rejected
            ' here.
            _XmlFile = context.PathCompletion(context.Variable.Resolve(action.XmlFile))
            If String.IsNullOrEmpty(XmlFile) Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_XmlFileNotDefinied, New ArgumentException(String.Format(My.Resources.Language.SwoodXmlImportOld_Msg_ResolvePropertyValueFailed, "XmlFile"), "XmlFile"))
            End If

            ' The backing field _MetaDataAlias is passed to GetAliasSet and is not assigned
            ' anywhere else in this class, so the MetaDataAlias property holds whatever that call
            ' leaves in it. Any of the three listed results aborts the run.
            Select Case AliasSetsUtil.GetAliasSet(context, action.UseAliasSets, action.MetaDataAlias, _MetaDataAlias)
                Case AliasSetsUtil.Result.NoAliasSet
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
                Case AliasSetsUtil.Result.NoAlias
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForMetaData)
                Case AliasSetsUtil.Result.AliasSetNotFound
                    ' Split(...).First() takes the first line of the alias text as the set name
                    ' shown in the message.
                    Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForMetaData, Split(action.MetaDataAlias, vbNewLine).First()))
            End Select

            ' Only NoAliasSet aborts here; for the parent-child alias, whose property is empty by
            ' default, the other results are not handled.
            Select Case AliasSetsUtil.GetAliasSet(context, action.UseAliasSets, action.ParentChildAlias, _ParentChildAlias)
                Case AliasSetsUtil.Result.NoAliasSet
                    Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
            End Select

            ' DpsTaskId is only checked for being non-empty and is not resolved, because it is the
            ' name of the variable that receives the import id at the end of Run.
            If String.IsNullOrEmpty(action.DpsTaskId) Then
                Throw New ApplicationException(My.Resources.Language.SwoodXmlImportOld_Msg_DpsTaskIdVariableNotDefinied, New ArgumentException(String.Format(My.Resources.Language.SwoodXmlImportOld_Msg_PropertyVariableNotDefinied, "DpsTaskId"), "DpsTaskId"))
            End If

            ' Datasource names a run variable whose value is read below with Variable.Get, rather
            ' than being resolved as text.
            If String.IsNullOrEmpty(action.Datasource) Then
                Throw New ApplicationException(My.Resources.Language.Global_Msg_NoVariableForDatasource)
            End If
            ' Any exception inside this block is replaced by the same NoDatasourceInVariable
            ' message, without attaching the original exception. This covers a missing dictionary
            ' key, a failed cast and the SqlUser check below.
            Try
                Dim datasource As Dictionary(Of String, Object) = Nothing
                ' The variable must hold a Dictionary(Of String, Object) with Server, Database,
                ' IntegratedSecurity, User and Password entries; CheckDatasource judges the
                ' dictionary before any key is read.
                datasource = context.Variable.Get(action.Datasource)
                If datasource Is Nothing OrElse SqlUtil.CheckDatasource(datasource) = False Then
                    Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, action.Datasource))
                End If
                _SqlServer = CStr(datasource("Server"))
                _SqlDatabase = CStr(datasource("Database"))
                _IntegratedSecurity = CBool(datasource("IntegratedSecurity"))
                _SqlUser = CStr(datasource("User"))
                Dim sqlPassword As SecureString = DirectCast(datasource("Password"), SecureString)
                ' NetworkCredential.Password converts the SecureString into a plain String, since
                ' TempDbParameter takes the password as text.
                _SqlPassword = New NetworkCredential(String.Empty, sqlPassword).Password

                ' A user name is required only for SQL authentication; when IntegratedSecurity is
                ' true, an empty User is accepted.
                If IntegratedSecurity = False AndAlso String.IsNullOrEmpty(SqlUser) Then
                    Throw New ApplicationException(My.Resources.Language.SwoodXmlImportOld_Msg_SqlUserNotDefined, New ArgumentException(String.Format(My.Resources.Language.SwoodXmlImportOld_Msg_ResolvePropertyValueFailed, "SqlUser"), "SqlUser"))
                End If
            Catch ex As Exception
                Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, action.Datasource))
            End Try
        End Sub

        Public ReadOnly Property SqlServer As String

        Public ReadOnly Property SqlDatabase As String

        Public ReadOnly Property IntegratedSecurity As Boolean

        Public ReadOnly Property SqlUser As String

        Public ReadOnly Property SqlPassword As String

        Public ReadOnly Property XmlFile As String

        Public ReadOnly Property MetaDataAlias As AliasSetsUtil.AliasSet

        Public ReadOnly Property ParentChildAlias As AliasSetsUtil.AliasSet
    End Class

    ''' <summary>
    ''' Default ITempDbProvider, which returns a new TempDb built from the given parameter on each
    ''' call.
    ''' </summary>
    Private Class TempDbProvider
        Implements ITempDbProvider

        Public Sub New()
        End Sub

        Public Function GetTempDb(parameter As TempDbParameter) As ITempDb Implements ITempDbProvider.GetTempDb
            Return New TempDb(parameter)
        End Function
    End Class

    ''' <summary>
    ''' Path of the XML file. It may contain variable references and is completed to a full path in
    ''' ResolvedProperties, where the empty default fails the check.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_Import_XmlFile_DisplayName")>
    <Description("Global_Import_XmlFile_Description")>
    <PropertyOrder(1)>
    <Required>
    <Variable(False)>
    Public Property XmlFile As String = ""

    ''' <summary>
    ''' Passed to AliasSetsUtil.GetAliasSet together with the alias texts; how the texts are
    ''' interpreted depends on that call.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_UseAliasSets_DisplayName")>
    <Description("Global_UseAliasSets_Description")>
    <PropertyOrder(2)>
    Public Property UseAliasSets As Boolean = False

    ''' <summary>
    ''' Alias text for metadata columns, defaulting to the full name list above. It is used twice:
    ''' resolved into an alias set for the temp database, and resolved as plain text for the XML
    ''' reader in Run.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_MetaDataAlias_DisplayName")>
    <Description("Global_MetaDataAlias_Description")>
    <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
    <PropertyOrder(3)>
    <Variable(False)>
    Public Property MetaDataAlias As String = CMetaDataAliasList

    ''' <summary>
    ''' Alias text for parent-child columns. It is Friend, so only this assembly can set it, and it
    ''' is empty by default.
    ''' </summary>
    <CategoryOrder("Global_Category_Input", 1)>
    <DisplayName("Global_ParentChildAlias_DisplayName")>
    <Description("Global_ParentChildAlias_Description")>
    <Editor(GetType(System.ComponentModel.Design.MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
    <PropertyOrder(4)>
    <Variable(False)>
    Friend Property ParentChildAlias As String = ""

    ''' <summary>
    ''' Name of the run variable that holds the connection dictionary; the default comes from a
    ''' resource string.
    ''' </summary>
    <CategoryOrder("Global_Category_Datasource", 2)>
    <DisplayName("Global_Datasource_DisplayName")>
    <Description("Global_Datasource_Description")>
    <DefaultValue("Global_Datasource_DefaultValue")>
    <PropertyOrder(1)>
    <Variable(True)>
    <Required>
    Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

    ''' <summary>
    ''' Name of the output variable that receives the import id.
    ''' </summary>
    <CategoryOrder("Global_Category_Output", 3)>
    <DisplayName("Global_DpsTaksId_DisplayName")>
    <Description("Global_DpsTaksId_Import_Description")>
    <PropertyOrder(1)>
    <Required>
    <Variable(True)>
    Public Property DpsTaskId As String = ""

    ''' <summary>
    ''' Builds all rows in memory on one ITempDbImport and calls ExecuteImport once at the end, so a
    ''' failure while reading elements means ExecuteImport is never reached.
    ''' </summary>
    Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
        Dim resolvedProperties As New ResolvedProperties(context, Me)

        ' GetTempDb is outside the Try, so a failure while creating the temp database surfaces
        ' unwrapped rather than under the generic import message below.
        Dim tempDb As ITempDb = _tempDbProvider.GetTempDb(New TempDbParameter() With {
            .SqlServer = resolvedProperties.SqlServer,
            .SqlDatabase = resolvedProperties.SqlDatabase,
            .SqlUser = resolvedProperties.SqlUser,
            .SqlPassword = resolvedProperties.SqlPassword,
            .IntegratedSecurity = resolvedProperties.IntegratedSecurity,
            .MetaDataAlias = resolvedProperties.MetaDataAlias,
            .ParentChildAlias = resolvedProperties.ParentChildAlias
            })

        Try
            ' One import collects every row of this run, and its Id is the value published at the
            ' end.
            Dim import As ITempDbImport = tempDb.CreateImport()

            With _swoodXml
                ' The reader gets the resolved alias texts, while the import received the alias
                ' sets built in ResolvedProperties; both come from the same two properties.
                .MetaDataAlias = context.Variable.Resolve(MetaDataAlias)
                .ParentChildAlias = context.Variable.Resolve(ParentChildAlias)
                .FileName = resolvedProperties.XmlFile
                ' Load runs after FileName is set, and any failure while reading the file is
                ' caught below and wrapped.
                .Load()

                ' Tells the reader which property names to expose: the metadata names followed by
                ' the parent-child names. This way each item(name) lookup in the loop asks for a
                ' name the reader was given.
                .SetBomElementPropertyNames(import.MetaDataPropertyNames.Concat(import.ParentChildPropertyNames))

                ' Maps each processed XML element to the metadata row created for it, so a child
                ' can find its parent's row through this map.
                Dim importedBomElements As New Dictionary(Of ISwoodXmlBomElement, IMetaDataRow)
                For Each item In _swoodXml.GetBomElements()
                    Dim newRowMd As IMetaDataRow
                    ' A root element gets a standalone metadata row and no parent-child row.
                    If item.Parent Is Nothing Then
                        newRowMd = import.CreateMetaDataRow()
                        For Each name In import.MetaDataPropertyNames
                            newRowMd(name) = item(name)
                        Next
                        import.AddMetaDataRow(newRowMd)
                        importedBomElements(item) = newRowMd
                    Else
                        ' The parent must already be in the map, which requires GetBomElements to
                        ' yield parents before children. Otherwise the indexer throws
                        ' KeyNotFoundException, which ends up wrapped in the ApplicationException
                        ' below.
                        Dim parentRowMd = importedBomElements(item.Parent)
                        ' CreateChildRow supplies the parent-child row, and its MetaData gives the
                        ' child's own metadata row. The child's values are written into both rows,
                        ' each using its own name list.
                        Dim newRowPc As IParentChildRow = import.CreateChildRow(parentRowMd)
                        newRowMd = newRowPc.MetaData
                        For Each name In import.MetaDataPropertyNames
                            newRowMd(name) = item(name)
                        Next
                        For Each name In import.ParentChildPropertyNames
                            newRowPc(name) = item(name)
                        Next
                        import.AddParentChildRow(newRowPc)
                    End If
                    ' Roots are already in the map, so this adds only children, registering the
                    ' child's metadata row so its own children can find it as their parent.
                    ' Example: root A, child B, grandchild C. A is mapped when created, B is
                    ' mapped here, and C's lookup returns B's metadata row.
                    If importedBomElements.ContainsKey(item) = False Then
                        importedBomElements(item) = newRowMd
                    End If
                Next
            End With

            tempDb.ExecuteImport(import)
            ' The variable named by DpsTaskId is set only after ExecuteImport returns, so a failed
            ' import leaves it untouched.
            context.Variable.Set(DpsTaskId, import.Id)

        Catch ex As Exception
            ' Every failure in the Try, from loading the file to executing the import, is rethrown
            ' with the same message and the original exception as InnerException.
            Throw New ApplicationException("Fehler beim Import.", ex)
        End Try
    End Sub
End Class

''' <summary>
''' Parent-child row of a temp database import. Its values go into its own DataRow through the alias
''' set, while its identity and metadata values come from the paired MetaDataRow.
''' </summary>
Public Class ParentChildRow
    Implements IParentChildRow

    Private ReadOnly _metaDataRow As MetaDataRow
    Private _ParentChildDataRow As DataRow
    Private _Alias As AliasSetsUtil.AliasSet
    Private _Parent As IMetaDataRow

    ''' <summary>
    ''' Friend constructor, so rows are created only inside this assembly. The parent argument is
    ''' the metadata row of the parent element, and all four references are stored as given.
    ''' </summary>
    Friend Sub New(metaDataRow As MetaDataRow, parentChildDataRow As DataRow, parent As IMetaDataRow, ByVal [alias] As AliasSetsUtil.AliasSet)
        _metaDataRow = metaDataRow
        _ParentChildDataRow = parentChildDataRow
        _Parent = parent
        _Alias = [alias]
    End Sub

    Friend ReadOnly Property ParentChildDataRow As DataRow
        Get
            Return _ParentChildDataRow
        End Get
    End Property

    Friend ReadOnly Property [Alias] As AliasSetsUtil.AliasSet
        Get
            Return _Alias
        End Get
    End Property

    ''' <summary>
    ''' The id is taken from the paired metadata row, so a parent-child row and its metadata row
    ''' report the same Id.
    ''' </summary>
    Public ReadOnly Property Id As String Implements ITempDbRow.Id
        Get
            Return _metaDataRow.Id
        End Get
    End Property

    ''' <summary>
    ''' Reads and writes the column of the parent-child DataRow whose name the alias set gives for
    ''' propertyName; metadata values are reached through MetaData, not through this indexer.
    ''' </summary>
    Default Public Property Item(propertyName As String) As String Implements ITempDbRow.Item
        Get
            Dim attributeName As String = GetAttributeNameOfPropertyName(propertyName)

            Return ParentChildDataRow(attributeName)
        End Get
        Set(Value As String)
            Dim attributeName As String = GetAttributeNameOfPropertyName(propertyName)

            ParentChildDataRow(attributeName) = Value
        End Set
    End Property

    Public ReadOnly Property MetaData As IMetaDataRow Implements IParentChildRow.MetaData
        Get
            Return _metaDataRow
        End Get
    End Property

    Public ReadOnly Property Parent As IMetaDataRow Implements IParentChildRow.Parent
        Get
            Return _Parent
        End Get
    End Property

    ''' <summary>
    ''' The single point where property names become column names; both get and set go through it,
    ''' so changing the alias set affects reads and writes alike.
    ''' </summary>
    Private Function GetAttributeNameOfPropertyName(propertyName As String) As String
        Return [Alias].Attribute(propertyName)
    End Function
End Class

''' <summary>
''' Metadata row of a temp database import: an id fixed at construction, plus a DataRow whose
''' columns are addressed by property name through the alias set.
''' </summary>
Public Class MetaDataRow
    Implements IMetaDataRow

    Private _DataRow As DataRow
    Private _Alias As AliasSetsUtil.AliasSet
    Private _Id As String

    ''' <summary>
    ''' Friend constructor; the id is stored as given and is never derived from the DataRow.
    ''' </summary>
    Friend Sub New(id As String, dataRow As DataRow, ByVal [alias] As AliasSetsUtil.AliasSet)
        _Id = id
        _DataRow = dataRow
        _Alias = [alias]
    End Sub

    Friend ReadOnly Property DataRow As DataRow
        Get
            Return _DataRow
        End Get
    End Property

    Friend ReadOnly Property [Alias] As AliasSetsUtil.AliasSet
        Get
            Return _Alias
        End Get
    End Property

    Public ReadOnly Property Id As String Implements ITempDbRow.Id
        Get
            Return _Id
        End Get
    End Property

    ''' <summary>
    ''' The alias set translates the property name into a column name before the DataRow is read or
    ''' written, so callers such as Run pass names from MetaDataPropertyNames rather than database
    ''' column names.
    ''' </summary>
    Default Public Property Item(propertyName As String) As String Implements ITempDbRow.Item
        Get
            Dim attributeName As String = GetAttributeNameOfPropertyName(propertyName)

            Return DataRow(attributeName)
        End Get
        Set(Value As String)
            Dim attributeName As String = GetAttributeNameOfPropertyName(propertyName)

            DataRow(attributeName) = Value
        End Set
    End Property

    Private Function GetAttributeNameOfPropertyName(propertyName As String) As String
        Return [Alias].Attribute(propertyName)
    End Function
End Class

''' <summary>
''' Settings passed to ITempDbProvider.GetTempDb. Run fills it from ResolvedProperties, with the
''' password already converted to plain text and SqlUser possibly empty when IntegratedSecurity is
''' true.
''' </summary>
Public Class TempDbParameter
    Public Property SqlServer As String
    Public Property SqlDatabase As String
    Public Property SqlUser As String
    Public Property SqlPassword As String
    Public Property IntegratedSecurity As Boolean
    Public Property MetaDataAlias As AliasSetsUtil.AliasSet
    Public Property ParentChildAlias As AliasSetsUtil.AliasSet
End Class
