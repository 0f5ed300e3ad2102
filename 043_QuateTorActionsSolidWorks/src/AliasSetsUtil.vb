Imports QuateTor.Interfaces

''' <summary>
''' The alias names of a BOM export: either the lines of the given text, or, with alias sets, the
''' rows of the named column of the job's alias set table (RunInfo "AliasSetTable").
''' </summary>
Public Class AliasSetsUtil

    Enum Result
        Ok = 1
        NoAliasSet
        NoAlias
        AliasSetNotFound
    End Enum

    Shared Function GetAliasSet(context As IRunContext, useAliasSets As Boolean, aliasNamesOrSetName As String, ByRef lstAlias As List(Of String)) As Result
        lstAlias = New List(Of String)
        aliasNamesOrSetName = context.Variable.Resolve(aliasNamesOrSetName)
        If useAliasSets Then
            Dim setTable As DataTable = TryCast(context.RunInfo("AliasSetTable"), DataTable)
            If setTable Is Nothing Then Return Result.NoAliasSet
            If String.IsNullOrEmpty(aliasNamesOrSetName) Then Return Result.NoAlias
            Dim column As String = Split(aliasNamesOrSetName, vbNewLine).First()
            If Not setTable.Columns.Contains(column) Then Return Result.AliasSetNotFound
            lstAlias.AddRange(setTable.Rows.Cast(Of DataRow).Select(Function(r) r(column).ToString()))
        ElseIf Not String.IsNullOrEmpty(aliasNamesOrSetName) Then
            lstAlias.AddRange(Split(aliasNamesOrSetName, vbNewLine))
        End If
        ' Trailing blank names are dropped; inner ones keep the positions of the names after them.
        While lstAlias.Count > 0 AndAlso String.IsNullOrWhiteSpace(lstAlias.Last())
            lstAlias.RemoveAt(lstAlias.Count - 1)
        End While
        Return Result.Ok
    End Function

End Class
