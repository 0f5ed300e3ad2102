' Builds an AliasSet, a numbered list of alias names, either from one column of the table that the
' AliasSets action stores in RunInfo("AliasSetTable") or straight from newline-separated text.
' GetAliasSet reports through Result why a set could not be built. It still hands back an empty
' AliasSet through its ByRef argument in those cases. Each position in the set gets a fixed
' attribute name such as Attribute01, and Attribute maps an alias name to the attribute of its
' position.
Imports QuateTor.Interfaces
Public Class AliasSetsUtil

    ''' <summary>
    ''' The values start at 1, and Ok is the only success.
    ''' </summary>
    Public Enum Result
        Ok = 1
        NoAliasSet = 2
        NoAlias = 3
        AliasSetNotFound = 4
    End Enum

    Public Shared Function GetAliasSet(context As IRunContext, useAliasSets As Boolean, aliasNamesOrSetName As String, ByRef aliasSet As AliasSet) As Result

        Dim lstAlias As New List(Of String)

        ' The input is resolved before either mode runs, so variables can supply the set name or
        ' the alias list.
        aliasNamesOrSetName = context.Variable.Resolve(aliasNamesOrSetName)

        If useAliasSets = True Then
            Dim dtAliasSet As System.Data.DataTable = TryCast(context.RunInfo("AliasSetTable"), DataTable)
            If dtAliasSet Is Nothing Then
                aliasSet = New AliasSet(lstAlias)
                Return Result.NoAliasSet
            End If
            If String.IsNullOrEmpty(aliasNamesOrSetName) Then
                aliasSet = New AliasSet(lstAlias)
                Return Result.NoAlias
            End If

            ' In table mode only the first line counts, as the column name. Splitting is on
            ' vbNewLine, so for "SetA" CRLF "x" the column is "SetA".
            Dim SetName = Split(aliasNamesOrSetName, vbNewLine).First 'Get alias set name (must be first line)
            If Not dtAliasSet.Columns.Contains(SetName) Then
                aliasSet = New AliasSet(lstAlias)
                Return Result.AliasSetNotFound
            End If

            For Each item As Object In dtAliasSet.Rows 'Loop and add alias
                ' A DBNull cell becomes an empty string, so the row keeps its place and later
                ' turns into a hidden item.
                lstAlias.Add(If(IsDBNull(item(SetName)), String.Empty, CStr(item(SetName))))
            Next

        Else
            ' Each line becomes one alias, and empty lines in the middle keep their positions.
            lstAlias.AddRange(Split(aliasNamesOrSetName, vbNewLine))
        End If

        ' Only trailing blank entries are dropped, scanning back to the first non-blank one. For
        ' example {"a","","b"," ",""} becomes {"a","","b"}, so the numbers of the remaining
        ' entries do not change.
        For i As Integer = lstAlias.Count - 1 To 0 Step -1 'Remove last ""
            If (String.IsNullOrEmpty(lstAlias(i).Trim) = False) Then Exit For
            lstAlias.RemoveAt(i)
        Next

        aliasSet = New AliasSet(lstAlias)
        Return Result.Ok
    End Function

    Public Class AliasSet

        Private Class AliasItem
            Public Property Name As String = String.Empty
            Public Property Number As Integer = -1
            Public Property Attribute As String = String.Empty
            Public Property Visible As Boolean = True
        End Class

        Private ReadOnly _lstAliasItems As New List(Of AliasItem)
        Private ReadOnly _lstAliasNames As New List(Of String)


        Friend Sub New(lstAlias As List(Of String))
            For i As Integer = 0 To lstAlias.Count - 1
                ' Numbers are 1-based and the attribute is zero-padded to two digits: index 0
                ' gives Attribute01, index 99 gives Attribute100.
                Dim item As New AliasItem With {.Name = lstAlias(i), .Number = i + 1, .Attribute = $"Attribute{i + 1:00}"}
                ' An empty name gets a random GUID and is hidden, so it uses up a number but is
                ' left out of Names and never matched by Attribute. A whitespace-only name is not
                ' empty and stays visible.
                If String.IsNullOrEmpty(item.Name) Then
                    item.Name = Guid.NewGuid.ToString
                    item.Visible = False
                Else
                    _lstAliasNames.Add(item.Name)
                End If
                _lstAliasItems.Add(item)
            Next
        End Sub

        Public ReadOnly Property Names As List(Of String)
            Get
                ' Returns a copy, so callers cannot change the internal list.
                Return _lstAliasNames.ToList
            End Get
        End Property

        Public Property CaseSensitive As Boolean = False

        Public Function Contains(name As String) As Boolean
            If Me.CaseSensitive = True Then
                Return _lstAliasNames.Contains(name)
            Else
                Return _lstAliasNames.Contains(name, StringComparer.OrdinalIgnoreCase)
            End If
        End Function

        Public Function Attribute(name As String) As String
            If String.IsNullOrEmpty(name) Then Return String.Empty
            If Me.CaseSensitive = True Then
                ' If names repeat, the first visible match wins.
                Dim item = _lstAliasItems.Where(Function(ai) ai.Name = name AndAlso ai.Visible).FirstOrDefault
                If item Is Nothing Then Return String.Empty
                Return item.Attribute
            Else
                ' The case-insensitive path compares lower-cased forms of both names.
                Dim item = _lstAliasItems.Where(Function(ai) ai.Name.ToLower = name.ToLower AndAlso ai.Visible).FirstOrDefault
                If item Is Nothing Then Return String.Empty
                Return item.Attribute
            End If
        End Function

    End Class

End Class
