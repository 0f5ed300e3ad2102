' Builds a lookup from alias names to positional attribute names such as "Attribute01". The names
' come either from a CRLF-separated list or from one column of the DataTable stored in the run
' info under "AliasSetTable". GetAliasSet resolves variables in the input and chooses the source.
' It then drops trailing blank entries and wraps the rest in an AliasSet, which callers query
' through Contains and Attribute.
Imports QuateTor.Interfaces
Imports System.Data

Public Class AliasSetsUtil

    Public Enum Result
        Ok = 1
        NoAliasSet = 2
        NoAlias = 3
        AliasSetNotFound = 4
    End Enum

    Public Class AliasSet

        ''' <summary>
        ''' One slot per input entry; Number is the 1-based position, and Attribute is derived from
        ''' that position.
        ''' </summary>
        Private Class AliasItem
            Public Property Name As String = String.Empty
            Public Property Number As Integer = -1
            Public Property Attribute As String = String.Empty

            Public Property Visible As Boolean = True
        End Class

        Private ReadOnly _lstAliasItems As New List(Of AliasItem)
        Private ReadOnly _lstAliasNames As New List(Of String)
        Private _CaseSensitive As Boolean = False

        Friend Sub New(lstAlias As List(Of String))
            For i = 0 To lstAlias.Count - 1
                ' Position decides the attribute, so index 0 gives "Attribute01" and index 11
                ' gives "Attribute12", whatever the name is.
                Dim ai = New AliasItem With {.Name = lstAlias(i), .Number = i + 1, .Attribute = $"Attribute{i + 1:00}"}
                ' Blank entries still take their slot, so later names keep their numbers, but they
                ' get a random GUID name and are hidden so they never match and never appear in
                ' Names.
                If String.IsNullOrEmpty(ai.Name) Then
                    ai.Name = Guid.NewGuid.ToString()
                    ai.Visible = False
                Else
                    _lstAliasNames.Add(ai.Name)
                End If
                _lstAliasItems.Add(ai)
            Next
        End Sub

        Public ReadOnly Property Names As List(Of String)
            Get
                ' Returns a copy, so callers cannot alter the internal name list.
                Return _lstAliasNames.ToList
            End Get
        End Property

        Public Property CaseSensitive As Boolean
            Set(value As Boolean)
                _CaseSensitive = value
            End Set
            Get
                Return _CaseSensitive
            End Get
        End Property

        Public Function Contains(name As String) As Boolean
            If CaseSensitive Then
                Return _lstAliasNames.Contains(name)
            Else
                Return _lstAliasNames.Contains(name, StringComparer.OrdinalIgnoreCase)
            End If
        End Function

        Public Function Attribute(name As String) As String
            If String.IsNullOrEmpty(name) Then Return String.Empty

            If CaseSensitive Then
                ' With duplicate names, the first visible item wins; an unknown or hidden name
                ' yields an empty string.
                Dim alias0 = _lstAliasItems.Where(Function(ai) ai.Name = name AndAlso ai.Visible).FirstOrDefault
                If alias0 Is Nothing Then Return String.Empty
                Return alias0.Attribute
            Else
                Dim alias0 = _lstAliasItems.Where(Function(ai) ai.Name.ToLower = name.ToLower AndAlso ai.Visible).FirstOrDefault
                If alias0 Is Nothing Then Return String.Empty
                Return alias0.Attribute
            End If
        End Function
    End Class

    ''' <summary>
    ''' aliasSet is assigned on every path, and is empty when the result is not Ok, so callers must
    ''' check the Result rather than test for Nothing.
    ''' </summary>
    Public Shared Function GetAliasSet(context As IRunContext,
                                       useAliasSets As Boolean,
                                       aliasNamesOrSetName As String,
                                       ByRef aliasSet As AliasSet) As Result

        Dim lstAliasNames As New List(Of String)

        'resolve aliasNamesOrSetName
        aliasNamesOrSetName = context.Variable.Resolve(aliasNamesOrSetName)

        If useAliasSets Then
            'aliasNamesOrSetName is a AliasSet_name
            'retrieve the Alias names from the AliasSets table
            Dim dtAliasSets = TryCast(context.RunInfo("AliasSetTable"), DataTable)
            If dtAliasSets Is Nothing Then
                aliasSet = New AliasSet(lstAliasNames)
                Return Result.NoAliasSet
            End If

            If String.IsNullOrEmpty(aliasNamesOrSetName) Then
                aliasSet = New AliasSet(lstAliasNames)
                Return Result.NoAlias
            End If

            ' Only the first line of the resolved text is used as the set name, which must equal a
            ' column name of the table.
            Dim aliasSetName = Split(aliasNamesOrSetName, vbCrLf).First
            If Not dtAliasSets.Columns.Contains(aliasSetName) Then
                aliasSet = New AliasSet(lstAliasNames)
                Return Result.AliasSetNotFound
            End If

            For Each row In dtAliasSets.Rows
                ' Each table row adds one entry, and DBNull becomes an empty string, which later
                ' turns into a hidden slot.
                lstAliasNames.Add(If(IsDBNull(row(aliasSetName)), String.Empty, row(aliasSetName)))
            Next
        Else
            lstAliasNames.AddRange(Split(aliasNamesOrSetName, vbCrLf))
        End If

        'filter list
        For i = lstAliasNames.Count - 1 To 0 Step -1
            If Not String.IsNullOrEmpty(lstAliasNames(i).Trim) Then Exit For
            lstAliasNames.RemoveAt(i)
        Next

        aliasSet = New AliasSet(lstAliasNames)
        Return Result.Ok
    End Function

    Public Shared Function GetAllAliasSetNames(context As IRunContext) As List(Of String)
        Dim lstAliasSetNames As New List(Of String)

        'get all aliasSet names from the DataTable
        Dim dtAliasSets = TryCast(context.RunInfo("AliasSetTable"), DataTable)
        If dtAliasSets IsNot Nothing Then
            For Each column As DataColumn In dtAliasSets.Columns
                ' Columns with empty names are skipped, so they are never offered as set names.
                If Not String.IsNullOrEmpty(column.ColumnName) Then
                    lstAliasSetNames.Add(column.ColumnName)
                End If
            Next
        End If
        Return lstAliasSetNames
    End Function

End Class
