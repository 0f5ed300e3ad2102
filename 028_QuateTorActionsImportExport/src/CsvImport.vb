' Imports a delimited text file into a database as MetaData and ParentChild rows for one task. Run
' checks the task id, datasource, file and delimiter in that order, and then resolves the two
' alias sets. It reads empty MetaData and ParentChild tables to get their columns, decodes the
' file with the chosen encoding and hands the text to SplitText, which returns every field as a
' string column. Each parsed row is then copied, through the alias sets, into one new MetaData row
' and one ParentChild row. Both tables are inserted only after all rows are built, MetaData first.
Imports QuateTor.Interfaces
Imports SpreadsheetGear
Imports System.IO
Imports System.Data
Imports System.Text
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.ComponentModel.Design

''' <summary>
''' The file becomes one MetaData row, and each data line of it one MetaData row and one
''' ParentChild row below the file.
''' </summary>
<Action("{701EB8F8-9334-4467-B358-06FD7AC3CDC4}",
  Name:="CsvImport",
  Title:="CsvImport_Title",
  Description:="CsvImport_Description",
  Category:="Global_Category_Csv",
  Position:=1,
  AllowSubAction:=False,
  UseTimeout:=False)>
Public Class CsvImport
  Implements IAction

  ''' <summary>
  ''' Besides being the default alias text for both alias properties, this value is the key looked
  ''' up in each alias set to store the running row number.
  ''' </summary>
  Private Const CMetaDataAliasList As String = "DPSRow"

  Private Const CParentChildAliasList As String = "DPSRow"

  ''' <summary>
  ''' Resolved as a variable and completed to a full path by the run context; the file must exist
  ''' when Run starts.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input),
  DisplayName("CsvImport_CsvFile_DisplayName"),
  Description("CsvImport_CsvFile_Description"),
  PropertyOrder(1),
  REQUIRED(),
  VARIABLE(False)>
  Public Property CsvFile As String = ""

  'Properties - Input   
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input),
 DisplayName("Global_DpsTaskId_DisplayName"),
 Description("Global_DpsTaskId_Description"),
 PropertyOrder(2),
 REQUIRED(),
 VARIABLE(False)>
  Public Property DpsTaskId As String = ""

  ''' <summary>
  ''' When False and MetaDataAlias is empty or only the default, Run builds an alias list from the
  ''' CSV's own column names.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input),
DisplayName("Global_UseAliasSets_DisplayName"),
Description("Global_UseAliasSets_Description"),
PropertyOrder(3)>
  Public Property UseAliasSets As Boolean = False

  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input),
  DisplayName("Global_MetaDataAlias_DisplayName"),
  Description("CsvImport_MetaDataAlias_Description"),
  PropertyOrder(4),
  Editor(GetType(MultilineStringEditor), GetType(UITypeEditor)),
  SyntaxEditor("Global_MetaDataAlias_DisplayName"),
  VARIABLE(False)>
  Public Property MetaDataAlias As String = CMetaDataAliasList

  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input),
DisplayName("Global_ParentChildAlias_DisplayName"),
Description("CsvImport_ParentChildAlias_Description"),
PropertyOrder(5),
Editor(GetType(MultilineStringEditor), GetType(UITypeEditor)),
SyntaxEditor("Global_MetaDataAlias_DisplayName"),
VARIABLE(False)>
  Public Property ParentChildAlias As String = CParentChildAliasList


  ''' <summary>
  ''' When True the first parsed line names the columns; otherwise columns are named by their
  ''' 1-based position.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input),
  DisplayName("CsvImport_FirstLineAreColumnHeaders_DisplayName"),
  Description("CsvImport_FirstLineAreColumnHeaders_Description"),
  PropertyOrder(6),
  DefaultValue(True)>
  Public Property FirstLineAreColumnHeaders As Boolean = True

  ''' <summary>
  ''' May be longer than one character; an empty resolved value stops Run before the file is read.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input),
  DisplayName("CsvImport_Delimiter_DisplayName"),
  Description("CsvImport_Delimiter_Description"),
  PropertyOrder(7),
  VARIABLE(False),
  REQUIRED(),
  DefaultValue(";")>
  Public Property Delimiter As String = ";"

  ''' <summary>
  ''' Opens a quoted field only at the very start of a field, and doubling it inside a quoted field
  ''' yields one literal copy; an empty value turns quoting off.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input),
DisplayName("CsvImport_TextQualifierStart_DisplayName"),
Description("CsvImport_TextQualifier_Description"),
PropertyOrder(8),
VARIABLE(False),
DefaultValue("""")>
  Public Property TextQualifierStart As String = """"

  ''' <summary>
  ''' Closes a quoted field, but doubled inside one it yields a single literal copy instead, e.g.
  ''' "a""b" becomes a"b.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input),
DisplayName("CsvImport_TextQualifierEnd_DisplayName"),
Description("CsvImport_TextQualifier_Description"),
PropertyOrder(9),
VARIABLE(False),
DefaultValue("""")>
  Public Property TextQualifierEnd As String = """"


  ''' <summary>
  ''' Mapped to a System.Text.Encoding in Run, except Utf8WithoutBom, which is read without an
  ''' explicit encoding.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Input),
  DisplayName("CsvImport_Encoding_DisplayName"),
  Description("CsvImport_Encoding_Description"),
  PropertyOrder(10)>
  Public Property TextEncoding As TextEncodingEnum = TextEncodingEnum.Unicode

  ''' <summary>
  ''' Names a variable whose value must be a Dictionary(Of String, Object) accepted by
  ''' SqlUtil.CheckDatasource.
  ''' </summary>
  <CategoryOrder("Global_Category_Datasource", CategoryOrderAttribute.CategoryPosition.Datasource),
  DisplayName("Global_Datasource_DisplayName"),
  Description("Global_Datasource_Description"),
  PropertyOrder(1),
  VARIABLE(),
  DefaultValue("Global_Datasource_DefaultValue"),
  REQUIRED()>
  Public Property Datasource As String = My.Resources.Language.Global_Datasource_DefaultValue


  ''' <summary>
  ''' The descriptions are the display labels; Utf8WithoutBom shows as UTF-8 and Utf8 as UTF-8-BOM.
  ''' </summary>
  Public Enum TextEncodingEnum
    <Description("Unicode")>
    Unicode
    <Description("ANSI")>
    Ansi
    <Description("ASCII")>
    Ascii
    <Description("UTF-7")>
    Utf7
    <Description("UTF-8")>
    Utf8WithoutBom
    <Description("UTF-8-BOM")>
    Utf8
    <Description("UTF-32")>
    Utf32
    <Description("Big-Endian-Unicode")>
    BigEndianUnicode
  End Enum

  ''' <summary>
  ''' Each check before the Try fails with its own ApplicationException before any database work;
  ''' errors raised inside the Try are rewrapped.
  ''' </summary>
  Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
    Dim sTaskId As String = context.Variable.Resolve(DpsTaskId)
    If String.IsNullOrEmpty(sTaskId) Then Throw New ApplicationException(My.Resources.Language.Global_Msg_NoDpsTaskId)

    Dim datasourceDict = CType(context.Variable.Get(Datasource), Dictionary(Of String, Object))
    If datasourceDict Is Nothing OrElse Not SqlUtil.CheckDatasource(datasourceDict) Then
      Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_NoDatasourceInVariable, Datasource))
    End If

    Dim sActiveFilePath As String = context.PathCompletion(context.Variable.Resolve(CsvFile))
    If Not File.Exists(sActiveFilePath) Then
      Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_FileDoesNotExisit, sActiveFilePath))
    End If

    Dim sDelimiter As String = context.Variable.Resolve(Delimiter)
    If ((sDelimiter Is Nothing) OrElse (sDelimiter.Length = 0)) Then Throw New ApplicationException(My.Resources.Language.CsvImport_Msg_NoDelimiter)

    ' Qualifiers may resolve to empty, which disables quoting in SplitText.
    Dim sTextQualifierStart As String = context.Variable.Resolve(TextQualifierStart)
    Dim sTextQualifierEnd As String = context.Variable.Resolve(TextQualifierEnd)

    Try
      Dim db = New SqlUtil(datasourceDict)

      Dim metaDataAliasSet As AliasSetsUtil.AliasSet = Nothing
      ' Any result other than the three failure codes continues with metaDataAliasSet filled; the
      ' error message names only the first line of the alias text.
      Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, MetaDataAlias, metaDataAliasSet)
        Case AliasSetsUtil.Result.NoAliasSet : Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
        Case AliasSetsUtil.Result.NoAlias : Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForMetaData)
        Case AliasSetsUtil.Result.AliasSetNotFound : Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForMetaData, Split(MetaDataAlias, vbNewLine).First))
      End Select

      Dim parentChildAliasSet As AliasSetsUtil.AliasSet = Nothing
      Select Case AliasSetsUtil.GetAliasSet(context, UseAliasSets, ParentChildAlias, parentChildAliasSet)
        Case AliasSetsUtil.Result.NoAliasSet : Throw New ApplicationException(My.Resources.Language.Global_Msg_NoAliasSets)
        Case AliasSetsUtil.Result.NoAlias : Throw New ApplicationException(My.Resources.Language.Global_Msg_AliasSetNotFoundForParentChild)
        Case AliasSetsUtil.Result.AliasSetNotFound : Throw New ApplicationException(String.Format(My.Resources.Language.Global_Msg_AliasSetNameNotFoundForParentChild, Split(ParentChildAlias, vbNewLine).First))
      End Select

      ' WHERE 1=0 returns no rows but the full column schema, so NewRow below yields rows shaped
      ' like the target tables.
      Dim sCsvContentMetaData As DataTable = db.Read("SELECT * FROM MetaData WHERE 1=0", False)
      Dim sCsvContentParentChild As DataTable = db.Read("SELECT * FROM ParentChild WHERE 1=0", False)

      ' Unicode is the fallback; Utf8WithoutBom has no case here because it takes the other branch
      ' of the read below.
      Dim encodingCsvFile As Encoding = Encoding.Unicode
      Select Case TextEncoding
        Case TextEncodingEnum.Unicode
          encodingCsvFile = Encoding.Unicode
        Case TextEncodingEnum.BigEndianUnicode
          encodingCsvFile = Encoding.BigEndianUnicode
        Case TextEncodingEnum.Ansi
          encodingCsvFile = Encoding.Default
        Case TextEncodingEnum.Ascii
          encodingCsvFile = Encoding.ASCII
        Case TextEncodingEnum.Utf7
          encodingCsvFile = Encoding.UTF7
        Case TextEncodingEnum.Utf8
          encodingCsvFile = Encoding.UTF8
        Case TextEncodingEnum.Utf32
          encodingCsvFile = Encoding.UTF32
      End Select


      Dim sCsvContent As String = String.Empty
      ' ReadAllText without an encoding reads UTF-8 and still honours a byte order mark if one is
      ' present.
      If TextEncoding = TextEncodingEnum.Utf8WithoutBom Then
        sCsvContent = File.ReadAllText(sActiveFilePath)
      Else
        sCsvContent = File.ReadAllText(sActiveFilePath, encodingCsvFile)
      End If

      ' Rows are split on Environment.NewLine only; other line endings stay inside field values.
      Dim sourceTable As DataTable = SplitText(sCsvContent, Environment.NewLine, sDelimiter, sTextQualifierStart, sTextQualifierEnd, FirstLineAreColumnHeaders)

      'If alias is not in use, then create the aliases to use an identical name for the field.

      If (Not UseAliasSets) Then

        ' Example: with columns Name and Qty and the default alias text, the built list is DPSRow,
        ' Name and Qty on separate lines; with an empty alias text it starts at Name. The result
        ' code of this GetAliasSet call is not checked.
        If String.IsNullOrEmpty(MetaDataAlias) OrElse MetaDataAlias.Trim.Equals(CMetaDataAliasList) Then
          Dim sMetadataAlias As String = MetaDataAlias
          For Each col As DataColumn In sourceTable.Columns
            If Not String.IsNullOrEmpty(sMetadataAlias) Then sMetadataAlias += String.Format("{0}", vbNewLine)
            sMetadataAlias += String.Format("{0}", col.ColumnName)
          Next
          'Get the aliasset to use for the fields landetra properties
          metaDataAliasSet = Nothing
          AliasSetsUtil.GetAliasSet(context, UseAliasSets, sMetadataAlias, metaDataAliasSet)
        End If

      End If

      'We use the filename as alternative note
      Dim substitutePartProductKey As String = Path.GetFileNameWithoutExtension(sActiveFilePath)
      ' A 60-character file name keeps its first 50 characters; the same value becomes the parent
      ' key in every ParentChild row.
      If substitutePartProductKey.Length > 50 Then substitutePartProductKey = substitutePartProductKey.Substring(0, 50)

      ' The file itself gets a MetaData row, so the parent that every data row names exists.
      Dim fileMetaDataRow As DataRow = sCsvContentMetaData.NewRow()
      ' This row carries no CSV data and no row number.
      fileMetaDataRow("GUID") = sTaskId
      fileMetaDataRow("DPSGUID") = substitutePartProductKey
      sCsvContentMetaData.Rows.Add(fileMetaDataRow)

      ' A 1-based count of data rows only, since SplitText has already consumed any header line.
      Dim rowNumber As Integer = 0
      For Each sourceRow As DataRow In sourceTable.Rows
        rowNumber += 1
        'Fill the metadatatable for this row.
        Dim metaDataRow As DataRow = sCsvContentMetaData.NewRow()
        metaDataRow("GUID") = sTaskId

        ' Each data row gets a fresh random key, which links its MetaData row to its ParentChild
        ' row.
        Dim sDPSGUID As String = Guid.NewGuid.ToString
        metaDataRow("DPSGUID") = sDPSGUID

        Dim parentChildRow As DataRow = sCsvContentParentChild.NewRow()
        parentChildRow("GUID") = sTaskId
        parentChildRow("DPSGUIDParent") = substitutePartProductKey
        parentChildRow("DPSGUIDChild") = sDPSGUID

        For Each col As DataColumn In sourceTable.Columns
          Dim columnname As String = col.ColumnName

          Dim colValue As Object = sourceRow(columnname)

          ' Only CSV columns named in the alias set are copied, into the field the set maps them
          ' to; other columns are dropped, and values stay strings.
          If metaDataAliasSet.Contains(columnname) Then
            metaDataRow(metaDataAliasSet.Attribute(columnname)) = colValue
          End If

          ' The same column may feed both tables at once.
          If parentChildAliasSet.Contains(columnname) Then
            parentChildRow(parentChildAliasSet.Attribute(columnname)) = colValue
          End If

        Next

        'Add rownumber if missing
        If metaDataAliasSet.Contains(CMetaDataAliasList) Then metaDataRow(metaDataAliasSet.Attribute(CMetaDataAliasList)) = rowNumber
        ' Like the MetaData row just above, the ParentChild row gets the row number under the
        ' field the DPSRow alias maps to, overwriting any CSV value the column loop copied there.
        If parentChildAliasSet.Contains(CParentChildAliasList) Then parentChildRow(parentChildAliasSet.Attribute(CParentChildAliasList)) = rowNumber

        sCsvContentMetaData.Rows.Add(metaDataRow)
        sCsvContentParentChild.Rows.Add(parentChildRow)
      Next

      'Insert the record in the database
      db.Insert(sCsvContentMetaData)
      db.Insert(sCsvContentParentChild)

    Catch ex As Exception
      ' Only the message is kept; the original exception type and stack trace are not passed on.
      Throw New ApplicationException(ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Devides the text of a CSV file into a DataTable
  ''' </summary>
  ''' <param name="text">The text to devide in the columns</param>
  ''' <param name="rowDelimiter">the row delimiter</param>
  ''' <param name="delimiter">The column delimiter</param>
  ''' <param name="textQualifierStart">The text qualifier start</param>
  ''' <param name="textQualifierEnd">The text qualifier end</param>
  ''' <param name="firstLineIsHeader">True if the first line are all header definitions</param>
  Private Function SplitText(text As String, rowDelimiter As String, delimiter As String, textQualifierStart As String, textQualifierEnd As String, firstLineIsHeader As Boolean) As DataTable
    ' Every column is created as String, so callers receive text values only.
    Dim Result As New DataTable

    'Cut off the last row delimiter
    While text.EndsWith(rowDelimiter)
      ' Removes every trailing row delimiter, so blank lines at the end do not become empty rows.
      text = text.Substring(0, text.Length - rowDelimiter.Length)
    End While

    '... and add a new delimiter 
    Dim textToHandle As String = text + "~"
    ' Each inner list is one parsed line; lines may have different field counts.
    Dim resultLst As New List(Of List(Of String))

    Dim lineList As New List(Of String)
    Dim isQualifierStarted As Boolean = False
    Dim currentSngValue As String = String.Empty

    ' The appended tilde at the last index always ends the current field and line and is never
    ' itself stored; even an unclosed quoted field ends there.
    For counter As Integer = 0 To textToHandle.Length - 1

      Dim currentChar As String = textToHandle.Substring(counter, 1)

      ' Inside a quoted field, delimiters and row delimiters are plain characters, so a field can
      ' span lines.
      If isQualifierStarted AndAlso counter < textToHandle.Length - 1 Then
        'If in textqualifier then add everything
        'Except a textqualifierstart, if the value have in the text

        If textQualifierEnd.Length > 0 AndAlso textToHandle.Substring(counter, textQualifierEnd.Length * 2).Equals(textQualifierEnd & textQualifierEnd) Then
          ' Skips both copies of the doubled qualifier; the loop's own increment supplies the last
          ' step.
          counter += textQualifierEnd.Length * 2 - 1
          currentSngValue += textQualifierEnd

        ElseIf textQualifierStart.Length > 0 AndAlso textToHandle.Substring(counter, textQualifierStart.Length * 2).Equals(textQualifierStart & textQualifierStart) Then
          counter += textQualifierStart.Length * 2 - 1
          currentSngValue += textQualifierStart

        ElseIf textQualifierEnd.Length > 0 AndAlso textToHandle.Substring(counter, textQualifierEnd.Length).Equals(textQualifierEnd) Then
          ' A single closing qualifier ends quoting; characters after it up to the next delimiter
          ' are appended unquoted, e.g. "ab"c gives abc.
          isQualifierStarted = False
          counter += textQualifierEnd.Length - 1
        Else
          'Add every character inside the textqualifier
          currentSngValue += currentChar
        End If

      Else
        ' Fields are trimmed when stored, so spaces around values are lost, even inside quotes.
        If counter = textToHandle.Length - 1 OrElse textToHandle.Substring(counter, delimiter.Length).Equals(delimiter) OrElse textToHandle.Substring(counter, rowDelimiter.Length).Equals(rowDelimiter) Then
          'Add to list if the counter is at the last char, 
          'or the delimiter are found
          'or the rowdelimiter are found
          lineList.Add(currentSngValue.Trim)
          currentSngValue = String.Empty

          ' Example: a;b, a newline, then c gives lines [a, b] and [c]; the sentinel closes the
          ' last line.
          If counter = textToHandle.Length - 1 OrElse textToHandle.Substring(counter, rowDelimiter.Length).Equals(rowDelimiter) Then
            'If the current char is the place to crop the rowdelimiter then skip.
            counter += rowDelimiter.Length - 1
            'If the counter is at the last char, 
            'or the rowdelimiter are found then add the current line list to the result and create a new list
            resultLst.Add(lineList)
            lineList = New List(Of String)
          Else
            'If the current char is the place to skip the delimiter then skip.
            counter += delimiter.Length - 1
          End If

        ElseIf textQualifierStart.Length > 0 AndAlso textToHandle.Substring(counter, textQualifierStart.Length).Equals(textQualifierStart) AndAlso currentSngValue.Length = 0 Then
          'Start the textqualifierstart just after start.
          isQualifierStarted = True
          ' Opens only when nothing has been collected for the field yet, so a qualifier after
          ' leading spaces or in mid-value stays literal.
          counter += textQualifierStart.Length - 1
        Else
          'Add every character outsize the textqualifier
          currentSngValue += currentChar
        End If

      End If

    Next

    ' True only until the first line is handled, so only the first line can be a header.
    Dim createDatacolumns As Boolean = True

    ' Empty input still yields one line with a single empty field. With a header this gives one
    ' column "1" and no rows; without one it gives one row with one empty value.
    For Each newRowInLst As List(Of String) In resultLst
      lineList = newRowInLst
      If createDatacolumns Then
        If (firstLineIsHeader) Then
          Result.Columns.Clear()
          Dim counter As Integer = 0
          For Each fieldName As String In lineList
            counter += 1
            ' Example: header ;Name gives columns 1 and Name. DataTable rejects duplicate names,
            ' so a repeated header name throws.
            If String.IsNullOrEmpty(fieldName) Then fieldName = counter.ToString()
            Result.Columns.Add(fieldName, GetType(String))
          Next

          'Skip to next row
          createDatacolumns = False
          Continue For
        End If
      End If

      'Add DataColumns to result if row haveAdded more Columns then earlier
      If lineList.Count > Result.Columns.Count Then
        ' Extra columns are named by 1-based position; e.g. header A;B and data line x;y;z add
        ' column 3. Shorter lines leave their trailing cells as DBNull.
        For n As Integer = Result.Columns.Count + 1 To lineList.Count
          Result.Columns.Add(n.ToString, GetType(String))
        Next
      End If

      'Now add a new Row in the Result
      Dim j As Integer = 0
      Dim newRow As DataRow = Result.NewRow

      For Each resultLine As String In lineList
        newRow(j) = resultLine
        j += 1
      Next

      Result.Rows.Add(newRow)

      ' Without a header the first line is data, and this stops later lines from being treated as
      ' headers.
      createDatacolumns = False
    Next

    Return Result
  End Function

End Class
