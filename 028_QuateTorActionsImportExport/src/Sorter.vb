' Assigns a hierarchy level to each document row of a SQL metadata table by peeling a parent/child
' table one layer at a time. Run first resets the level column with three UPDATEs (NULL, then 0
' for drawings, then 999 for rows with no link). It then loads the still-unlevelled rows, and the
' pairs whose parent is among them, into memory. Each pass gives the current level to rows that
' are not a child in any pending pair, then drops the pairs those rows parent, so their children
' qualify on the next pass. When a pass levels nothing, CheckRecursive (walking GetParents, a
' binary search like FindChild over the child-sorted pair array) finds a repeated ancestor and
' levels it to break the cycle. The levelled rows are finally written back, keyed on GUID and
' DPSGUID.
Imports QuateTor.Interfaces
Imports System.ComponentModel

<ActionAttribute("{CD9DEA48-56FF-4452-A96E-BFC3CAC0AC4A}" _
  , Name:="Sorter" _
  , Title:="Sorter_Title" _
  , Description:="Sorter_Description" _
  , Category:="Update_Category" _
  , Position:=2 _
  , AllowSubAction:=False _
  , UseTimeout:=False)>
Public Class Sorter
  Implements IAction

#Region "Properties"

  <CategoryOrder("Global_Category_Input_Sql", CategoryOrderAttribute.CategoryPosition.First), DisplayName("GLOBAL_XML_SQLSERVER"), Description("GLOBAL_XML_SQLSERVER_DESCRIPTION"), PropertyOrder(1), Required, Variable(False)> _
  Public Property SqlServer As String = "(localdb)\MSSQLLocalDB"

  <CategoryOrder("Global_Category_Input_Sql", CategoryOrderAttribute.CategoryPosition.First), DisplayName("GLOBAL_XML_SQLDATABASE"), Description("GLOBAL_XML_SQLDATABASE_DESCRIPTION"), PropertyOrder(2), Required, Variable(False)> _
  Public Property SqlDatabase As String = "SOLROTIATools"

  ''' <summary>
  ''' Read directly rather than through context.Variable; when False, Run requires a non-empty user
  ''' and password.
  ''' </summary>
  <CategoryOrder("Global_Category_Input_Sql", CategoryOrderAttribute.CategoryPosition.First), DisplayName("GLOBAL_XML_SQLINTEGRATEDSECURITY"), Description("GLOBAL_XML_SQLINTEGRATEDSECURITY_DESCRIPTION"), DefaultValue(True), PropertyOrder(3)> _
  Public Property IntegratedSecurity As Boolean = False

  <CategoryOrder("Global_Category_Input_Sql", CategoryOrderAttribute.CategoryPosition.First), DisplayName("GLOBAL_XML_SQLUSER"), Description("GLOBAL_XML_SQLUSER_DESCRIPTION"), PropertyOrder(4), Variable(False)> _
  Public Property SqlUser As String = ""

  <CategoryOrder("Global_Category_Input_Sql", CategoryOrderAttribute.CategoryPosition.First), DisplayName("GLOBAL_XML_SQLPASSWORD"), Description("GLOBAL_XML_SQLPASSWORD_DESCIRPTION"), PropertyOrder(5), Variable(False), PasswordPropertyText(True)> _
  Public Property SqlPassword As String = ""

  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Second), DisplayName("EPDM_XML_METADATA_TABLE"), Description("Sorter_MetaDataTable_Description"), PropertyOrder(1), Variable(False), Required> _
  Public Property MetaDataTable As String = "MetaData"

  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Second), DisplayName("EPDM_XML_PARENTCHILD_TABLE"), Description("Sorter_ParentChildTable_Description"), PropertyOrder(2), Variable(False), Required> _
  Public Property ParentChildTable As String = "ParentChild"

  ''' <summary>
  ''' Name of the metadata column that receives the level; it is used as a SQL column and as a
  ''' DataView filter column.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Second), DisplayName("Sorter_MetaDataLevelField_DisplayName"), Description("Sorter_MetaDataLevelField_Description"), DefaultValue("Level"), PropertyOrder(3), Variable(False), Required> _
  Public Property MetaDataLevelField As String = "Level"

  ''' <summary>
  ''' When non-empty after resolving, every query in Run is narrowed to rows whose GUID equals this
  ''' value, with single quotes doubled; when empty, whole tables are processed.
  ''' </summary>
  <CategoryOrder("Global_Category_Input", CategoryOrderAttribute.CategoryPosition.Second), DisplayName("Global_SolrotiaTaskId_DisplayName"), Description("Global_SolrotiaTaskId_Description"), PropertyOrder(4), Variable(False)> _
  Public Property SolrotiaTaskId As String = ""

  ''' <summary>
  ''' Path of a text file for cycle paths; when empty, cycles are only noted in the run log. The
  ''' file is overwritten on the first pass that finds a cycle.
  ''' </summary>
  <CategoryOrder("Global_Category_Log", CategoryOrderAttribute.CategoryPosition.Third), DisplayName("Sorter_CircularReferencesLog_DisplayName"), Description("Sorter_CircularReferencesLog_Description"), PropertyOrder(1), Variable(False)> _
  Public Property CircularReferencesLog As String = ""

#End Region

  ''' <summary>
  ''' Cancellation is checked between steps and inside the loops; leaving early skips the final
  ''' write, but the UPDATEs already executed stay, so rows can be left at NULL, 0 or 999 only.
  ''' </summary>
  Public Sub Run(context As IRunContext, options As IRunOptions) Implements IAction.Run
    Dim sqlServer As String = context.Variable.Resolve(Me.SqlServer)
    Dim sqlDatabase As String = context.Variable.Resolve(Me.SqlDatabase)
    Dim sqlUser As String = context.Variable.Resolve(Me.SqlUser)
    Dim sqlPassword As String = context.Variable.Resolve(Me.SqlPassword)
    Dim metadataTable As String = context.Variable.Resolve(Me.MetaDataTable)
    Dim parentChildTable As String = context.Variable.Resolve(Me.ParentChildTable)
    Dim metadataLevelField As String = context.Variable.Resolve(Me.MetaDataLevelField)
    Dim solrotiaTaskId As String = context.Variable.Resolve(Me.SolrotiaTaskId)
    Dim circularReferencesLog As String = context.Variable.Resolve(Me.CircularReferencesLog)

    If String.IsNullOrEmpty(sqlServer) Then
      Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_SERVER_NOT_DEFINED)
    End If
    If String.IsNullOrEmpty(sqlDatabase) Then
      Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_DATABASE_NOT_DEFINED)
    End If
    ' User and password are only required when integrated security is off.
    If Not Me.IntegratedSecurity Then
      If String.IsNullOrEmpty(sqlUser) Then
        Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_USER_NOT_DEFINED)
      End If
      If String.IsNullOrEmpty(sqlPassword) Then
        Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_PASSWORD_NOT_DEFINED)
      End If
    End If
    If String.IsNullOrEmpty(metadataTable) Then
      Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_METADATA_TABLE_NOT_DEFINED)
    End If
    If String.IsNullOrEmpty(parentChildTable) Then
      Throw New ApplicationException(My.Resources.Language.GLOBAL_SQL_PARENTCHILD_TABLE_NOT_DEFINED)
    End If

    Try

      'open database
      Dim cn As New SqlUtil(sqlServer, sqlDatabase, sqlUser, sqlPassword, Me.IntegratedSecurity)

      Dim query As String = String.Empty

      'set metadata Level field to NULL
      Try
        context.Log(IRunContext.LogLevel.Info, "Set Level to NULL")
        query = String.Format("UPDATE {0} SET {1}=NULL ", metadataTable, metadataLevelField)
        If Not String.IsNullOrEmpty(solrotiaTaskId) Then
          query &= String.Format(" WHERE {0}='{1}'", "GUID", solrotiaTaskId.Replace("'", "''"))
        End If
        cn.Execute(query)
      Catch ex As Exception
        Throw New ApplicationException(String.Format(My.Resources.Language.GLOBAL_XML_SQL_ERROR, query, My.Resources.Language.EPDM_XML_METADATA_TABLE), ex)
      End Try

      If context.Runner.CancellationPending Then
        Exit Sub
      End If

      'set metadata Level field to 0 for all drawings
      Try
        context.Log(IRunContext.LogLevel.Info, "Set Level to 0 for drawings")
        ' Drawings are recognised by a SOLROTIAKeyId ending in .slddrw or .drw; because the 999
        ' step below only touches NULL rows, a drawing with no links keeps 0.
        query = String.Format("UPDATE {0} SET {1}=0 WHERE ({2} LIKE '%.slddrw' OR {2} LIKE '%.drw') ", metadataTable, metadataLevelField, "SOLROTIAKeyId")
        If Not String.IsNullOrEmpty(solrotiaTaskId) Then
          query &= String.Format(" AND {0}='{1}'", "GUID", solrotiaTaskId.Replace("'", "''"))
        End If
        cn.Execute(query)
      Catch ex As Exception
        Throw New ApplicationException(String.Format(My.Resources.Language.GLOBAL_XML_SQL_ERROR, query, My.Resources.Language.EPDM_XML_METADATA_TABLE), ex)
      End Try

      If context.Runner.CancellationPending Then
        Exit Sub
      End If

      'set metadata Level field to 999 for all documents without parents
      Try
        context.Log(IRunContext.LogLevel.Info, "Set Level to 999 for documents without parents")
        ' A row gets 999 when no pair with the same GUID names its DPSGUID as parent or child. The
        ' task filter appended after the closing parenthesis applies to the outer metadata row.
        query = String.Format("UPDATE {0} SET {1}=999 WHERE {1} IS NULL AND NOT EXISTS (SELECT * FROM {2} WHERE {0}.{6} IN ({2}.{3},{2}.{4}) AND {2}.{5}={0}.{5}) ", metadataTable, metadataLevelField, parentChildTable, "DPSGUIDParent", "DPSGUIDChild", "GUID", "DPSGUID")
        If Not String.IsNullOrEmpty(solrotiaTaskId) Then
          query &= String.Format(" AND {0}='{1}'", "GUID", solrotiaTaskId.Replace("'", "''"))
        End If
        cn.Execute(query)
      Catch ex As Exception
        Throw New ApplicationException(String.Format(My.Resources.Language.GLOBAL_XML_SQL_ERROR, query, My.Resources.Language.EPDM_XML_METADATA_TABLE), ex)
      End Try

      If context.Runner.CancellationPending Then
        Exit Sub
      End If

      'read metadata table
      Dim mdTable As DataTable
      Try
        context.Log(IRunContext.LogLevel.Info, "Read MetaData")
        ' Drawings and parentless documents already have a level, so they are absent from mdTable
        ' and are not written back. Only rows levelled in the loop release pairs, so pairs under
        ' them are not read below.
        query = String.Format("SELECT * FROM {0} WHERE {1} IS NULL", metadataTable, metadataLevelField)
        If Not String.IsNullOrEmpty(solrotiaTaskId) Then
          query &= String.Format(" AND {0}='{1}'", "GUID", solrotiaTaskId.Replace("'", "''"))
        End If
        mdTable = cn.Read(query, False)
      Catch ex As Exception
        Throw New ApplicationException(String.Format(My.Resources.Language.GLOBAL_XML_SQL_ERROR, query, My.Resources.Language.EPDM_XML_METADATA_TABLE), ex)
      End Try

      If context.Runner.CancellationPending Then
        Exit Sub
      End If

      'read parentchild table
      Dim pcTable As Data.DataTable
      Try
        context.Log(IRunContext.LogLevel.Info, "Read ParentChild")
        ' Only pairs whose parent is in mdTable are read, so the children of a drawing start as top
        ' documents.
        query = String.Format("SELECT {1},{2} FROM {0} WHERE {1} IN (SELECT {3} FROM {4} WHERE {5} IS NULL AND {4}.{6}={0}.{6})", parentChildTable, "DPSGUIDParent", "DPSGUIDChild", "DPSGUID", metadataTable, metadataLevelField, "GUID")
        If Not String.IsNullOrEmpty(solrotiaTaskId) Then
          query &= String.Format(" AND {0}='{1}'", "GUID", solrotiaTaskId.Replace("'", "''"))
        End If
        ' FindChild and GetParents binary-search the child column, so this ordering is what makes
        ' them work.
        query &= " ORDER BY DPSGUIDChild"
        pcTable = cn.Read(query, False)
      Catch ex As Exception
        Throw New ApplicationException(String.Format(My.Resources.Language.GLOBAL_XML_SQL_ERROR, query, My.Resources.Language.EPDM_XML_PARENTCHILD_TABLE), ex)
      End Try

      If context.Runner.CancellationPending Then
        Exit Sub
      End If

      'process all nodes starting with Level 1
      Dim level As Integer = 1

      'create an array of parent/child pairs
      context.Log(IRunContext.LogLevel.Info, "Build array")
      ' Column index 0 holds the parent, 1 the child, and 2 a marker: empty for pending, "*" once
      ' the parent has been levelled. With no pairs the upper bound is -1, and both searches
      ' return at once.
      Dim sArr(2, pcTable.Rows.Count - 1) As String
      For curr As Integer = 0 To pcTable.Rows.Count - 1
        Dim row As DataRow = pcTable.Rows(curr)
        sArr(0, curr) = row.Item(0).ToString
        sArr(1, curr) = row.Item(1).ToString
        'Mark as not processed
        sArr(2, curr) = ""
        row = Nothing
      Next

      'loop until all nodes have been processed
      Dim circularReferences As Boolean = False
      context.Log(IRunContext.LogLevel.Info, "Processing")
      While True

        If context.Runner.CancellationPending Then
          Exit Sub
        End If

        context.Log(IRunContext.LogLevel.Info, "Level:  " & level.ToString)

        'no more nodes without level
        Dim mdView As New Data.DataView(mdTable) With {
          .RowFilter = "[" & metadataLevelField & "] IS NULL"
        }
        If mdView.Count = 0 Then
          Exit While
        End If

        context.Log(IRunContext.LogLevel.Info, "Processing MetaData rows: " & mdView.Count.ToString)

        Dim found As Boolean = False
        Dim curr As Integer = 0
        Dim child As Integer = 0

        'set levels at this level
        For Each mdRow As Data.DataRowView In mdView

          If context.Runner.CancellationPending Then
            Exit Sub
          End If

          curr += 1
          If curr Mod 1000 = 0 Then
            context.Log(IRunContext.LogLevel.Info, "Row " & curr.ToString & " / " & child.ToString)
          End If

          ' FindChild also sees pairs marked "*" in this same pass, so a child whose parent is
          ' levelled now still finds its pair and waits. Example: pair P to C; on pass 1, P gets 1
          ' and the pair is marked, C is still found as a child, compaction drops the pair, and on
          ' pass 2, C gets 2.
          Dim idx As Integer = FindChild(sArr, mdRow.Row.Item("DPSGUID").ToString)
          If idx = -1 Then
            mdRow(metadataLevelField) = level
            Dim guid As String = mdRow.Row.Item("DPSGUID").ToString()
            ' The parent column is not sorted, so a linear scan marks every pending pair this row
            ' parents; child counts released pairs for the progress log.
            For curr2 As Integer = sArr.GetLowerBound(1) To sArr.GetUpperBound(1)
              If sArr(0, curr2).Equals(guid) Then
                child += 1
                sArr(2, curr2) = "*"
              End If
            Next
            found = True
          End If
        Next

        context.Log(IRunContext.LogLevel.Info, "Processed ParentChild rows: " & child.ToString)

        ' No row levelled means each remaining row is still the child of a pending pair, which the
        ' code handles as a cycle.
        If found = False AndAlso mdView.Count > 0 Then
          ' When no path is set, circularReferences becomes True before the loop below, so none of
          ' its file writes happen.
          If circularReferences = False Then
            context.Log(IRunContext.LogLevel.Info, "Circular references found.")
            If Not String.IsNullOrEmpty(circularReferencesLog) Then
              context.Log(IRunContext.LogLevel.Info, String.Format("Write circular references in log '{0}'", circularReferencesLog))
              IO.File.WriteAllText(circularReferencesLog, "*** List ***" & vbNewLine)
            Else
              circularReferences = True
            End If
          End If

          Dim mdView2 As New Data.DataView(mdTable) With {
            .RowFilter = "[" & metadataLevelField & "] IS NULL"
          }
          Dim mdView3 As New Data.DataView(mdTable)
          For Each mdRow As Data.DataRowView In mdView2
            ' Example: pairs A to B, B to A, and A to C. For C the path grows C, A, B, and A
            ' repeats, giving {C,A,B,A}; its last entry, A, is the row on the cycle that gets
            ' levelled.
            Dim list As List(Of String) = CheckRecursive(sArr, mdRow("DPSGUID").ToString())
            If list.Count > 0 Then
              ' The filter still requires a NULL level, so a cycle member reached from several
              ' rows is levelled only once; releasing its pairs lets the rest of the cycle proceed
              ' on later passes.
              mdView3.RowFilter = String.Format("{0}='{1}'", "DPSGUID", list.Last) & " AND [" & metadataLevelField & "] IS NULL"
              If mdView3.Count > 0 Then
                mdView3.Item(0).Item(metadataLevelField) = level
                Dim guid As String = list.Last
                For curr2 As Integer = sArr.GetLowerBound(1) To sArr.GetUpperBound(1)
                  If sArr(0, curr2).Equals(guid) Then
                    child += 1
                    sArr(2, curr2) = "*"
                  End If
                Next
              End If

              If Not circularReferences Then
                IO.File.AppendAllText(circularReferencesLog, vbNewLine & vbNewLine)

                Dim cache As New List(Of Tuple(Of String, String))
                For Each guid As String In list
                  Dim code As String = ""
                  mdView3.RowFilter = String.Format("{0}='{1}'", "DPSGUID", guid)
                  If mdView3.Count > 0 Then
                    code = mdView3.Item(0)("SOLROTIAKeyId").ToString
                  End If
                  ' Inserting at the front reverses the path, so {C,A,B,A} is written as A, B, A,
                  ' C, each as DPSGUID and SOLROTIAKeyId.
                  cache.Insert(0, New Tuple(Of String, String)(guid, code))
                Next
                For Each t As Tuple(Of String, String) In cache
                  IO.File.AppendAllText(circularReferencesLog, t.Item1 & " - " & t.Item2 & vbNewLine)
                Next
              End If
            End If
          Next
          ' Set only after the loop so every row of this pass is logged; later cycle passes skip
          ' both the header and the path entries.
          circularReferences = True
        End If

        'keep only the pairs not processed yet
        Dim arr2(2, sArr.GetUpperBound(1)) As String
        Dim last2 As Integer = -1
        For curr3 = sArr.GetLowerBound(1) To sArr.GetUpperBound(1)
          If sArr(2, curr3).Equals("") Then
            last2 += 1
            arr2(0, last2) = sArr(0, curr3)
            arr2(1, last2) = sArr(1, curr3)
            arr2(2, last2) = ""
          End If
        Next

        ' Preserve may only resize the last dimension, which is the pair index here; if nothing is
        ' pending, last2 is -1 and the array becomes empty.
        ReDim Preserve arr2(2, last2)
        sArr = arr2
        level += 1

      End While

      If context.Runner.CancellationPending Then
        Exit Sub
      End If

      'write metadatatable
      context.Log(IRunContext.LogLevel.Info, "Write MetaData")
      Try
        ' Only rows read into mdTable are written, so drawings and 999 rows keep the values set by
        ' the UPDATEs; rows are matched on GUID and DPSGUID.
        Dim primaryList As List(Of String) = {"GUID", "DPSGUID"}.ToList()
        cn.Write(mdTable, metadataTable, primaryList)
      Catch ex As Exception
        Throw New ApplicationException(My.Resources.Language.Sorter_Msg_ErrorWritingInTable, ex)
      End Try

    Catch ex As Exception
      ' The rethrown exception carries only the message text of the caught one.
      Throw New ApplicationException(ex.Message)
    End Try


  End Sub

  ''' <summary>
  ''' Binary search of the child column that returns the index of one pair naming this child, or -1.
  ''' It relies on the array being sorted by child.
  ''' </summary>
  Private Function FindChild(ByVal sArr(,) As String, ByVal child As String) As Integer

    ' low starts at the lower bound and high at the upper bound, and the search narrows between
    ' them.
    Dim low As Integer = sArr.GetLowerBound(1)
    Dim high As Integer = sArr.GetUpperBound(1)

    If high = -1 Then
      FindChild = -1
      Exit Function
    End If

    ' The division is floating point and the result is converted to Integer with rounding half to
    ' even: low 0 and high 3 give 1.5, which becomes 2, while low 0 and high 1 give 0.5, which
    ' becomes 0.
    Dim midpoint As Integer = (low + high) / 2
    Do While True
      Dim Value As String = sArr(1, midpoint)
      If Value.Equals(child) Then
        FindChild = midpoint
        Exit Function
      End If
      ' The bounds move onto the midpoint rather than past it, so the midpoint can stall. The
      ' check below handles that case.
      If child < Value Then
        high = midpoint
      Else
        low = midpoint
      End If
      Dim newmidpoint As Integer = (low + high) / 2
      If midpoint = newmidpoint Then
        ' When the midpoint stops moving and the ends are adjacent, the index held in high is
        ' tested once more before giving up.
        If (high - low) = 1 Then
          low = high
          newmidpoint = low
        Else
          FindChild = -1
          ' Not found
          Exit Function
        End If
      End If
      midpoint = newmidpoint
    Loop

  End Function

  ''' <summary>
  ''' Finds one pair for this child by the same search as FindChild, then widens to the run of
  ''' adjacent pairs with the same child and returns their parents in array order; it returns an
  ''' empty list when the child is absent.
  ''' </summary>
  Private Function GetParents(ByVal sArr(,) As String, ByVal child As String) As List(Of String)

    Dim low As Integer = sArr.GetLowerBound(1)
    Dim high As Integer = sArr.GetUpperBound(1)

    If high = -1 Then
      Return New List(Of String)
    End If

    Dim midpoint As Integer = (low + high) / 2
    While True
      Dim Value As String = sArr(1, midpoint)
      If Value.Equals(child) Then

        'parents found
        Dim low2 As Integer = midpoint
        Dim high2 As Integer = midpoint

        'get low bound
        For j As Integer = midpoint To sArr.GetLowerBound(1) Step -1
          If Not sArr(1, j).Equals(child) Then
            Exit For
          End If
          low2 = j
        Next j

        'get high bound
        For j As Integer = midpoint To sArr.GetUpperBound(1)
          If Not sArr(1, j).Equals(child) Then
            Exit For
          End If
          high2 = j
        Next j

        'all items found
        Dim parents As New List(Of String)
        For j As Integer = low2 To high2
          parents.Add(sArr(0, j))
        Next j
        Return parents

      End If
      If child < Value Then
        high = midpoint
      Else
        low = midpoint
      End If
      Dim newmidpoint As Integer = (low + high) / 2
      If midpoint = newmidpoint Then
        ' Same stall handling as in FindChild: when the ends are adjacent, the upper index is
        ' tried once more before returning an empty list.
        If (high - low) = 1 Then
          low = high
          newmidpoint = low
        Else
          'Not found
          Return New List(Of String)
        End If
      End If
      midpoint = newmidpoint
    End While

  End Function

  ''' <summary>
  ''' Depth-first walk upward through parents, with list holding the path from the starting guid. It
  ''' returns that path plus the first parent already on it, or an empty list when no branch
  ''' revisits a row.
  ''' </summary>
  Private Function CheckRecursive(ByVal sArr(,) As String, ByVal guid As String, Optional list As List(Of String) = Nothing) As List(Of String)
    If list Is Nothing Then
      list = New List(Of String) From {guid}
    End If

    'find all parents
    For Each parent As String In GetParents(sArr, guid)
      'If no circular reference is found an empty list is returned
      'otherwise circular reference is detected if
      'parent was already parsed
      If list.Contains(parent) Then
        'circular reference
        Dim result As List(Of String) = list.ToList()
        result.Add(parent)
        Return result
      End If
      'copy list to continue recursive call
      Dim localList As List(Of String) = list.ToList()
      localList.Add(parent)
      Dim result2 As List(Of String) = CheckRecursive(sArr, parent, localList)
      ' The first cycle found on any branch ends the whole walk.
      If result2.Count > 0 Then
        'circular reference detected from parent; stop all and return this
        Return result2
      End If
    Next

    Return New List(Of String)
  End Function

End Class
