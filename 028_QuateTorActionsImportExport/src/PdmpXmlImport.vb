' Imports a bill-of-materials XML file into the MetaData and ParentChild tables of the database
' behind a datasource variable, and tags every inserted row with a task id. Run resolves and
' checks the settings and loads alias sets that translate XML column names into table columns. It
' refuses a task id already present in either table, then builds the INSERT statements in memory
' and executes them in one call at the end. Afterwards the XML file is copied to a backup folder
' when one exists, and deleted after a successful import or a backup. Apo2DblApo escapes quotes in
' the task id and in the cell values placed into the SQL text.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.IO
Imports QuateTor.Interfaces

'-------------------------------------------------------------------------------
'  Module    :  PdmpXmlImport
'  Purpose   :  Imports data from EPDM into database
'-------------------------------------------------------------------------------

<INTERFACES.ActionAttribute("{B6F8CFC2-3342-4B51-9E00-D99F3E1A5ADF}", Name:="EPDM_XML_Import", Title:="EPDM_XML_IMPORT_TITLE",
                            Description:="EPDM_XML_IMPORT_DESCRIPTION",
                            Category:="Global_Category_XmlImport", Position:=1, AllowSubAction:=False, UseTimeout:=True)>
Public Class PdmpXmlImport
  Implements IAction

#Region "CONSTANTS"


  Private Const CMetaDataAliasList As String = ""

  Private Const CParentChildAliasList As String = ""

#End Region

#Region "Kodierung"
  ''' <summary>
  ''' Kodierungsformate der Import/Export-Klasse (einstellungen-Abhängig)
  ''' </summary>
  Private Enum XmlFormatEnum
    ''' <summary>
    ''' Initial value that remains when neither bom nor document nodes are found, which makes Run
    ''' reject the file.
    ''' </summary>
    unkown = 0
    tabulary = 10
    structured = 20
  End Enum

#End Region

  '-------------------------------------------------------------------------
  'Parameters
  '-------------------------------------------------------------------------
#Region "Parameters"

  ''' <summary>
  ''' Run resolves the path through context variables and lets the context complete it before
  ''' checking that the file exists.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", 1)>
  <DisplayName("EPDM_XML_IMPORT_FILE")>
  <Description("EPDM_XML_IMPORT_FILE_DESCRIPTION")>
  <PropertyOrder(1)>
  <Required()>
  <Variable(False)>
  Public Property XmlFile As String = ""

  ''' <summary>
  ''' The resolved value is written into the GUID column of every inserted row and must not already
  ''' occur in MetaData or ParentChild.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", 1)>
  <DisplayName("Global_DpsTaskId_DisplayName")>
  <Description("Global_DpsTaskId_Description")>
  <PropertyOrder(2)>
  <Required()>
  <Variable(False)>
  Public Property DpsTaskId As String = ""

  <CategoryOrder("Global_Category_Input", 1)>
  <DisplayName("Global_UseAliasSets_DisplayName")>
  <Description("Global_UseAliasSets_Description")>
  <PropertyOrder(3)>
  Public Property UseAliasSets As Boolean = False

  ''' <summary>
  ''' When the named alias set is not found, the first line of this text is quoted in the error
  ''' message.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", 1)>
  <DisplayName("Global_MetaDataAlias_DisplayName")>
  <Description("Global_MetaDataAlias_Description")>
  <PropertyOrder(4)>
  <Editor(GetType(MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
  <Variable(False)>
  Public Property MetaDataAlias As String = ""


  <CategoryOrder("Global_Category_Input", 1)>
  <DisplayName("Global_ParentChildAlias_DisplayName")>
  <Description("Global_ParentChildAlias_Description")>
  <PropertyOrder(5)>
  <Editor(GetType(MultilineStringEditor), GetType(System.Drawing.Design.UITypeEditor))>
  <Variable(False)>
  Public Property ParentChildAlias As String = ""

  ''' <summary>
  ''' When this folder does not exist, no backup is made and the XML file is deleted only after a
  ''' successful import.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", 1)>
  <DisplayName("EPDM_XML_BACKUPFOLDER")>
  <Description("EPDM_XML_BACKUPFOLDER_DESCRIPTION")>
  <PropertyOrder(6)>
  <Variable(False)>
  Public Property BackUpFolder As String = ""

  ''' <summary>
  ''' Datasource
  ''' </summary>
  ''' <remarks></remarks>
  <CategoryOrder("Global_Category_Datasource", 2)>
  <DisplayName("Global_Datasource_DisplayName")>
  <Description("Global_Datasource_Description")>
  <DefaultValue("Global_Datasource_DefaultValue")>
  <PropertyOrder(1)>
  <Variable(True)>
  <Required()>
  Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue

#End Region

  '-------------------------------------------------------------------------
  ' Run
  '-------------------------------------------------------------------------
#Region "Run"
  ''' <summary>
  ''' run action
  ''' </summary>
  ''' <param name="context"></param>
  ''' <param name="options"></param>
  ''' <remarks></remarks>
  Public Sub Run(ByVal context As IRunContext, ByVal options As IRunOptions) Implements IAction.Run

    'get dps task id
    Dim sGuid As String = context.Variable.Resolve(Me.DpsTaskId)
    ' The id is checked first because it keys both the duplicate check and every inserted row.
    If (String.IsNullOrEmpty(sGuid)) Then
      Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaskId)
    End If

    ' datasource
    Dim SqlCon As Dictionary(Of String, Object) = Nothing
    ' The variable must hold a dictionary of connection settings that SqlUtil.CheckDatasource
    ' accepts.
    SqlCon = context.Variable.Get(Me.Datasource)
    If (SqlCon Is Nothing OrElse Not SqlUtil.CheckDatasource(SqlCon)) Then
      Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Me.Datasource))
    End If

    'get XmlFile path
    Dim sFile As String = context.PathCompletion(context.Variable.Resolve(Me.XmlFile))

    'XmlFile does not exist
    If (Not File.Exists(sFile)) Then
      ' This check sits before the Try block, so a missing file never reaches the
      ' backup-and-delete logic in Finally.
      Throw New ApplicationException(My.Resources.Language.EPDM_XML_FILE_DOES_NOT_EXIST)
    End If

    ' backupfolder
    Dim sBackUp As String = context.Variable.Resolve(Me.BackUpFolder)
    ' Set only after the database call returns, so Finally deletes the file without a backup only
    ' when the import went through.
    Dim bImported As Boolean = False

    Try

      'SQL connector
      Dim pSql As New SqlUtil(SqlCon)

      ' Collects every INSERT statement; nothing is written until all boms have been parsed.
      Dim aSql As New List(Of String)

      'aliases
      Dim aMetaDataAlias As AliasSetsUtil.AliasSet = Nothing
      ' Only the three failure results raise errors; any other result continues with the alias set
      ' filled in.
      Select Case AliasSetsUtil.GetAliasSet(context, Me.UseAliasSets, Me.MetaDataAlias, aMetaDataAlias)
        Case AliasSetsUtil.Result.NoAliasSet
          Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
        Case AliasSetsUtil.Result.NoAlias
          Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForMetaData)
        Case AliasSetsUtil.Result.AliasSetNotFound
          Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForMetaData,
                                                       Split(Me.MetaDataAlias, vbNewLine).First))
      End Select
      Dim aParentChildAlias As AliasSetsUtil.AliasSet = Nothing
      Select Case AliasSetsUtil.GetAliasSet(context, Me.UseAliasSets, Me.ParentChildAlias, aParentChildAlias)
        Case AliasSetsUtil.Result.NoAliasSet
          Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
        Case AliasSetsUtil.Result.NoAlias
          Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForParentChild)
        Case AliasSetsUtil.Result.AliasSetNotFound
          Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForParentChild,
                                                       Split(Me.ParentChildAlias, vbNewLine).First))
      End Select

      'Prüfen ob bereits vorhanden
      Dim Sql As String = ""
      Sql = String.Format("SELECT TOP(1) * FROM MetaData WHERE [{0}]='{1}'", "GUID", Apo2DblApo(sGuid))
      ' Besides rejecting a reused task id, the returned table's columns serve later as the list
      ' of column names a MetaData INSERT may target.
      Dim dtExist As DataTable = pSql.Read(Sql, False)
      If dtExist.Rows.Count > 0 Then Throw New ApplicationException(My.Resources.Language.EPDM_XML_IMPORT_DPSTaksID_ALLREADY_USED)
      Sql = String.Format("SELECT TOP(1) * FROM ParentChild WHERE [{0}]='{1}'", "GUID", Apo2DblApo(sGuid))
      Dim dtExistPC As DataTable = pSql.Read(Sql, False)
      If dtExistPC.Rows.Count > 0 Then Throw New ApplicationException(My.Resources.Language.EPDM_XML_IMPORT_DPSTaksID_ALLREADY_USED)

      'Zugang zur XML
      Dim xmlDoc As New Xml.XmlDocument
      Try
        ' Parse errors are wrapped with the original exception kept as the inner exception.
        xmlDoc.Load(sFile)
      Catch ex As Exception
        'XML-Parseerror
        Throw New ApplicationException(My.Resources.Language.GLOBAL_XML_XML_ERROR, ex)
      End Try

      'Strukturdaten-XML erkennen
      Dim iType As XmlFormatEnum = XmlFormatEnum.unkown
      If xmlDoc.SelectNodes("/xml/transactions/transaction/document").Count > 0 Then iType = XmlFormatEnum.structured
      ' Checked after the structured test, so a file with both bom and document nodes is treated
      ' as tabulary.
      If xmlDoc.SelectNodes("/xml/transactions/transaction/bom").Count > 0 Then iType = XmlFormatEnum.tabulary
      If iType = XmlFormatEnum.unkown Then
        Throw New ApplicationException(My.Resources.Language.EPDM_XML_IMPORT_UNKOWN_XML_FORMAT)
      End If

      'Falls später ParentChild-Datensätze anzugen sind
      Dim oParentFixed As Xml.XmlNode = Nothing

      Select Case iType
        Case XmlFormatEnum.structured
        Case XmlFormatEnum.tabulary
          'Tabulary-XML
          Dim sParentGuid As String = String.Empty      'falls ParentChild-Datensätze mitgeliefert werden

          For Each oBom As Xml.XmlNode In xmlDoc.SelectNodes("/xml/transactions/transaction/bom")
            '* bom
            oParentFixed = Nothing
            Dim oBomHeader As Xml.XmlNode = oBom.SelectSingleNode("bomheader")
            Dim lAtt As New List(Of AttributeMapping)
            For Each oAtt As Xml.XmlNode In oBomHeader.ChildNodes
              ' Each header child maps a column name to its col_no; cells in the rows refer back
              ' to these numbers.
              lAtt.Add(New AttributeMapping(oAtt.Attributes("name").Value, oAtt.Attributes("col_no").Value))
            Next

            '* bomrow
            For Each oRow As Xml.XmlNode In oBom.SelectNodes("bomrow")
              ' GUIDs erzegugen
              Dim sParentChildGuid As String = Guid.NewGuid.ToString
              ' Each row starts with the task id and its fresh row guid, and mapped cells are
              ' appended as further columns.
              Dim sFields As String = String.Format("([{0}],[{1}],", "GUID", "DPSGUID")
              Dim sValues As String = String.Format("('{0}','{1}',", Apo2DblApo(sGuid), sParentChildGuid)

              For Each oRowAtt As Xml.XmlNode In oRow.ChildNodes

                'MetaData
                Dim lMetaData = (From s As AttributeMapping In lAtt Where s.Number = oRowAtt.Attributes("col_no").Value _
                                    Select s).ToList
                ' A cell is used only when exactly one header entry with its col_no is in the
                ' alias set; zero or several matches drop the cell. Example: header Part with
                ' col_no 3 and a cell with col_no 3 and value A'B become [PartNo] and N'A''B' when
                ' aMetaDataAlias.Attribute returns PartNo for Part and MetaData has that column.
                Dim iValidMetaData As Integer = (From s As AttributeMapping In lMetaData Where aMetaDataAlias.Contains(s.Name) Select s).Count
                If iValidMetaData = 1 Then
                  Dim sField As String = aMetaDataAlias.Attribute(lMetaData.First.Name)
                  If dtExist.Columns.Contains(sField) Then
                    sFields += String.Format("[{0}],", sField)
                    sValues += String.Format("N'{0}',", Apo2DblApo(oRowAtt.Attributes("value").Value))
                  End If
                End If

              Next
              ' Trim removes only the trailing comma and leaves the opening parenthesis, so
              ' ([GUID],[DPSGUID],[PartNo], becomes ([GUID],[DPSGUID],[PartNo] and then gets its
              ' closing parenthesis.
              Sql = String.Format("INSERT INTO MetaData {0}) VALUES {1})", sFields.Trim(","c), sValues.Trim(","c))
              aSql.Add(Sql)

              'Wenn row und Kind, führe ParentChild-Import aus
              If oRow.Attributes("row_no").Value = 0 And oBom.SelectNodes("bomrow").Count > 1 Then
                ' Row 0 becomes the parent only when the bom has other rows, so a single-row bom
                ' produces no ParentChild records.
                oParentFixed = oRow
                sParentGuid = sParentChildGuid
              End If
              ' Rows with row_no above 0 that come after the parent get a ParentChild record
              ' linking the parent's DPSGUID to their own; the parent row itself never does.
              If oParentFixed IsNot Nothing And oRow.Attributes("row_no").Value > 0 Then
                Sql = "INSERT INTO ParentChild "
                sFields = String.Format("([{0}],[{1}],[{2}],", "GUID", "DPSGUIDParent", "DPSGUIDChild")
                Dim sChildGuid As String = sParentChildGuid
                ' The child guid is the same DPSGUID used in this row's MetaData insert, which
                ' ties the two tables together.
                sValues = "('" & Apo2DblApo(sGuid) & "','" & sParentGuid & "','" & sChildGuid & "',"

                If oRow.Attributes("row_no").Value > 0 Then

                  For Each oRowAtt As Xml.XmlNode In oRow.ChildNodes

                    'ParentChild
                    Dim lParentChild = (From s As AttributeMapping In lAtt Where s.Number = oRowAtt.Attributes("col_no").Value _
                                        Select s).ToList
                    ' Same exactly-one rule as for MetaData, applied against the parent-child
                    ' alias set and the ParentChild columns.
                    Dim iValidChildChild As Integer = (From s As AttributeMapping In lParentChild Where aParentChildAlias.Contains(s.Name) Select s).Count
                    If iValidChildChild = 1 Then
                      Dim sField As String = aParentChildAlias.Attribute(lParentChild.First.Name)
                      If dtExistPC.Columns.Contains(sField) Then
                        sFields += String.Format("[{0}],", sField)
                        sValues += String.Format("N'{0}',", Apo2DblApo(oRowAtt.Attributes("value").Value))
                      End If
                    End If

                  Next
                End If
                ' ParentChild-Import
                Sql += String.Format("{0}) VALUES {1})", sFields.Trim(","c), sValues.Trim(","c))
                aSql.Add(Sql)
              End If
            Next
          Next
      End Select

      'insert into db
      pSql.Execute(aSql)
      bImported = True

    Catch ex As ApplicationException
      Throw ex
    Catch ex As Exception
      ' Other exceptions are rewrapped, keeping only their message.
      Throw New ApplicationException(ex.Message)
    Finally
      ' This also runs for failures raised inside the Try, so a rejected duplicate task id still
      ' moves the file to the backup folder when that folder exists.
      Dim bXmlExists As Boolean = File.Exists(sFile)
      Dim bBackUpDir As Boolean = Directory.Exists(sBackUp)
      If bXmlExists And bBackUpDir Then
        ' An existing backup with the same file name is overwritten.
        File.Copy(sFile, Path.Combine(sBackUp, Path.GetFileName(sFile)), True)
      End If
      ' The source file is deleted after a successful import, or once a backup copy was made.
      If bXmlExists And (bImported Or bBackUpDir) Then File.Delete(sFile)

    End Try

  End Sub

#End Region

#Region "Methods"

  Public Shared Function Apo2DblApo(ByVal sql As String) As String
    ' Doubles single quotes so a value fits inside a quoted SQL literal, e.g. O'Neil becomes
    ' O''Neil.
    Return Replace(sql, "'", "''")
  End Function

#End Region

End Class
