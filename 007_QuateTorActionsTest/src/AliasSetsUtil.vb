''' <summary>
''' Builds alias sets for templates and maps alias names to numbered attribute fields.
''' </summary>
Public Class AliasSetsUtil
  Public Enum Result
    Ok = 1
    NoAliasSet = 2
    NoAlias = 3
    AliasSetNotFound = 4
  End Enum

  Public Class AliasSet
    Private Class AliasItem
      Public Property Name As String = String.Empty
      Public Property Number As Integer = -1
      Public Property Attribute As String = String.Empty
      Public Property Visible As Boolean = True
    End Class

    Private ReadOnly _lstAliasItems As New List(Of AliasItem)
    Private ReadOnly _lstAliasNames As New List(Of String)

#Region "Properties"
    Public Property NameAliasSet As String = String.Empty

    ''' <summary>
    ''' Each entry's 1-based position fixes its number, e.g. index 0 gives 1 and "Attribute01",
    ''' index 11 gives 12 and "Attribute12".
    ''' </summary>
    Friend Sub New(ByVal lstAlias As List(Of String))
      For i As Integer = 0 To lstAlias.Count - 1
        Dim ai = New AliasItem With {.Name = lstAlias(i), .Number = i + 1, .Attribute = $"Attribute{(i + 1):00}"}
        ' An empty name keeps its slot so the names after it keep their numbers. It gets a random
        ' unique name and is hidden, so no lookup matches it and Names leaves it out.
        If String.IsNullOrEmpty(ai.Name) Then
          ai.Name = Guid.NewGuid.ToString
          ai.Visible = False
        Else
          _lstAliasNames.Add(ai.Name)
        End If
        _lstAliasItems.Add(ai)
      Next
    End Sub


    Public ReadOnly Property Names As List(Of String)
      Get
        ' Returns a copy, so callers cannot change the stored names.
        Return _lstAliasNames.ToList
      End Get
    End Property


    Public Property CaseSensitive As Boolean = False

    ''' <summary>
    ''' Prüft, ob der Name {name} in der Aliasliste vorhanden ist
    ''' </summary>
    Public Function Contains(name As String) As Boolean
      If Me.CaseSensitive Then
        Return _lstAliasNames.Contains(name)
      Else
        Return _lstAliasNames.Contains(name, StringComparer.OrdinalIgnoreCase)
      End If
    End Function

    ''' <summary>
    ''' gibt den Aliasnamen für das Attribut zurück, 
    ''' wenn das Attribut ein Name in der Liste enthalten ist, 
    ''' wird leer für den Aliasnamen zurückgegeben
    ''' </summary>
    Public Function GetAliasnameOfAttribute(attribute As String) As String
      Dim retval = String.Empty
      If attribute.StartsWith("Attribute", StringComparison.OrdinalIgnoreCase) Then
        ' Val reads the leading digits after "Attribute", so "Attribute07" gives 7. A suffix with
        ' no digits gives 0, which matches no entry because numbers start at 1.
        Dim number = CInt(Val(attribute.Substring(9)))
        Dim alias_item = Me._lstAliasItems.Where(Function(ai) ai.Number = number AndAlso ai.Visible).FirstOrDefault
        If alias_item Is Nothing Then
          retval = String.Empty
        Else
          retval = alias_item.Name
        End If
      End If
      Return retval
    End Function

    ''' <summary>
    ''' gibt das Attribut des übergebenen Namens zurück, 
    ''' wenn der Name nicht in der Liste forhanden ist, 
    ''' wird leer zurückgegeben
    ''' </summary>
    Public Function Attribute(name As String) As String
      'hier schon nur leeren Namen prüfen
      If String.IsNullOrEmpty(name) Then Return String.Empty
      If Me.CaseSensitive Then
        Dim alias_item = Me._lstAliasItems.Where(Function(ai) ai.Name = name AndAlso ai.Visible).FirstOrDefault
        If alias_item Is Nothing Then
          Return String.Empty
        Else
          Return alias_item.Attribute
        End If
      Else
        Dim alias_item = Me._lstAliasItems.Where(Function(ai) ai.Name.ToLower = name.ToLower AndAlso ai.Visible).FirstOrDefault
        If alias_item Is Nothing Then
          Return String.Empty
        Else
          Return alias_item.Attribute
        End If
      End If
    End Function
#End Region
  End Class

  ''' <summary>
  ''' Gibt die für einen Template gültige Aliasliste zurück (stellen Sie auf jeden Fall sicher, dass der Kontext ein Template-Kontext ist)
  ''' </summary>
  Public Shared Function GetAliasSet(context As Interfaces.IRunContext, useAliasSets As Boolean, aliasNamesOrSetName As String, ByRef aliasSet As AliasSet) As Result
    Dim lstAlias As New List(Of String)
    ' Variables are resolved before the text is read as a column name or as alias lines.
    aliasNamesOrSetName = context.Variable.Resolve(aliasNamesOrSetName)
    Dim nameAliasSet As String = String.Empty
    If useAliasSets Then
      'AliasSetTable aus dem Kontext holen
      Dim tbl As DataTable = TryCast(context.RunInfo("AliasSetTable"), DataTable)
      ' Every early return still sets aliasSet to an empty set, so callers never get Nothing.
      If tbl Is Nothing Then
        aliasSet = New AliasSet(lstAlias)
        Return Result.NoAliasSet
      Else
        If String.IsNullOrEmpty(aliasNamesOrSetName) Then
          aliasSet = New AliasSet(lstAlias)
          Return Result.NoAlias
        Else
          ' Only the first line is taken as the column name.
          nameAliasSet = Split(aliasNamesOrSetName, vbCrLf).First
          If Not tbl.Columns.Contains(nameAliasSet) Then
            aliasSet = New AliasSet(lstAlias)
            Return Result.AliasSetNotFound
          Else
            ' Row order sets the numbering, so row n becomes AttributeNN.
            For Each row As Object In tbl.Rows
              Dim cell As Object = row(nameAliasSet)
              lstAlias.Add(If(IsDBNull(cell), String.Empty, CStr(cell)))
            Next
          End If
        End If
      End If
    Else
      ' Each typed line is one alias, and blank lines keep their slot.
      lstAlias.AddRange(Split(aliasNamesOrSetName, vbCrLf))
    End If

    'am Ende leere Einträge weg
    For i As Integer = lstAlias.Count - 1 To 0 Step -1
      If Not String.IsNullOrEmpty(lstAlias.Item(i).Trim) Then Exit For
      lstAlias.RemoveAt(i)
    Next

    aliasSet = New AliasSet(lstAlias)
    ' Stays empty when names were typed in rather than taken from the table.
    aliasSet.NameAliasSet = nameAliasSet
    Return Result.Ok
  End Function

End Class
